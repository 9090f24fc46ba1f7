' Traces the chief ray for one object height during optimisation and caches the result per object
' entry. The main routine asks JfoundOptimObj for a table index. If that entry is already filled,
' it restores the launch data, plane centres, error codes and the per-surface ray array from the
' tables and returns. Otherwise it finds the ray through the stop centre with RAYCENstop, gets
' sagittal rim data from RAYsagittal, traces the skew ray with TSKEW_forOptim and writes the
' results back to the tables. The second routine runs the same search and trace without touching
' any table.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ComAnalysis
	
	''2019/6/24
	
	''20160520
	
	''OPD
	
	''200823
	
	''2020/07/04
	'================================================
	'Ver.7 New
	
    Public Sub ChiefTrace_forOptimRay(ByRef RayObjY As Double, ByRef iErrFlag As Integer, ByRef Y0 As Object, ByRef X0 As Object, ByRef Z0 As Object, ByRef NW As Object, ByRef Y1 As Object, ByRef X1 As Object, ByRef PrinFlag As Object)
		Dim AL, Y, X, Z, CHF1, CHF2, CHT As Double
		Dim MSPRM2 As Short
		Dim K, L As Short
		Dim PCY, PCX, X1A, Y1A, Z1A As Double
		Dim RIMX1, RIMY1, RIMY2 As Double
		Dim I, N, NW2 As Short
        Dim Yt, Y1t, X1t, TAN As Double
        Dim Y1d, X1d As Double
        Dim PAI As Double
        Dim IERR As Short
        Dim MsgString As String

        Dim JERR, JERS As Short
		
		Dim RIMT1, RIMT2 As Double
		Dim NMIN As Short
		
		Dim G As Short

		Dim Y1k, X1k As Double
		Dim I1 As Short


        '2023.03.23
        iErrFlag = 0

        Dim K1, K2 As Short
        Dim JNdef As Short

        ' JNdef selects the cache row for this object height. Row 0 is never read back from the
        ' cache below, but the compute path still writes to it.
        JNdef = JfoundOptimObj(RayObjY)

		' A filled row skips the whole trace. X0 and Z0 are returned as zero whatever was passed
		' in; only Y0 comes from the table.
		If JNdef <> 0 And JsetFlag(JNdef) = 1 Then
            Y0 = Y0Table(JNdef)
			X0 = 0.0#
			Z0 = 0.0#
            Y1 = Y1Table(JNdef)
            X1 = X1Table(JNdef)
            NW = NWtable(JNdef)
            PlaneYeCt = PlaneYeCtTable(JNdef)
            PlaneXeCt = PlaneXeCtTable(JNdef)

            PLChiefErCode1 = JERtable(JNdef)
            PLChiefErSurf1 = JERStable(JNdef)

            ' A stored error code makes every later call for this row fail at once. Ray is left
            ' untouched here because a failed trace never stored its rows.
            If PLChiefErCode1 <> 0.0# Then
                iErrFlag = 1
                Exit Sub
            Else

            End If

            ' Rows 0 to Msurf, 13 columns each, restore Ray as TSKEW_forOptim left it.
            ' ChiefMemoryJ takes the final row.
            For K2 = 0 To Msurf
                For K1 = 0 To 12
                    Ray(K2, K1) = ChiefRayTable(JNdef, K2, K1)
                Next
            Next

            For K1 = 0 To 12
                ChiefMemoryJ(K1) = ChiefRayTable(JNdef, Msurf, K1)
            Next

            Exit Sub
		End If

		' Resets the shared chief-ray state before a fresh trace.
		PAI = PAIU
		ChiefRayError = 0
		RayInterFace = 1
		I = 0
		OPDcalFlag = 0
        MSPRM2 = PrinFlag
        Y = Y0
        X = X0
        Z = Z0
        NW2 = NW
        Y1d = Y1
        X1d = X1
		'
		' Find a chief ray that passes through the center of the STOP surface.
		'
        Yt = Y
        Y1t = 0.0#
        TAN = 0.0#
        RAYCENstop(NW2, Yt, Y1t, Z, Y1k, X1k, Y1d, IERR, MSPRM2)

        ' A failed stop-centre search reports code 10 and exits with iErrFlag still 0 and JsetFlag
        ' unset. The same object height is therefore searched again on the next call.
        If IERR Then
            JERR = 10
            JERS = 1
            ChiefRayError = 10
            ' The message is skipped when ChiefErrMessageDispFlag is 1, when IoptimState is 3 or
            ' when MsgEraceState is 1.
            If ChiefErrMessageDispFlag = 1 Then

            Else

                If IoptimState <> 3 And MsgEraceState <> 1 Then
                    If Language = "ENG" Then

                        MsgString = " Not comverged the iteration process to find the ray incident to the center of STOP surface.(Ctrace1)"

                    Else

                        MsgString = "絞り面の中心を通る光線を探す逐次近似が収束しませんでした(Ctrace1)"
                    End If

                    MsgBox(MsgString, , AppName)
                End If

            End If


            Exit Sub
        Else
            CHT = Y1d

            ' Entry and exit values are read from Ray as it stands after RAYCENstop: row 0 for
            ' entry, and row Msurf-1, columns 10 to 12, for exit.
            ChiefEntM = Ray(0, 12)
            ChiefExitL = Ray(Msurf - 1, 10)
            ChiefExitK = Ray(Msurf - 1, 11)
            ChiefExitM = Ray(Msurf - 1, 12)

            Chief1 = Y1d

            ''20160520

            RimYU1 = Y1k
            RimYL1 = X1k

            ' Only the first rim value from the sagittal search is kept; RIMY2 is not used
            ' afterwards.
            RAYsagittal(NW2, Yt, Y1t, Z, RIMY1, RIMY2, Y1d, IERR, MSPRM2)
            RimXU1 = RIMY1

            K = 0
            L = 1
            PCY = PlaneYeCt
            PCX = PlaneXeCt
            OPDcalFlag = 0
            ' K = 0 and L = 1 are passed with the plane centres. The trace reports its error code
            ' in IERRAY(1) and a second value in IERRAY(2), and both are cached below.
            TSKEW_forOptim(NW2, K, Y, X, Z, PCY, PCX, L, MSPRM2)

            If IERRAY(1) Then
                iErrFlag = 1
            Else
                ' Only a successful trace stores its per-surface rows; the cached path later
                ' copies these back into Ray.
                For K2 = 0 To Msurf
                    For K1 = 0 To 12
                        ChiefRayTable(JNdef, K2, K1) = Ray(K2, K1)
                    Next

                Next

                For K1 = 0 To 12
                    ChiefMemoryJ(K1) = Ray(Msurf, K1)
                    ChiefMemoryTable(JNdef, K1) = ChiefMemoryJ(K1)
                Next
            End If

            ' The scalar tables and JsetFlag are written whether or not the trace failed. A
            ' failure is therefore remembered through JERtable and returned at once on the next
            ' call.
            Y0Table(JNdef) = Y0
            Y1 = Y1d
            Y1Table(JNdef) = Y1d
            X1Table(JNdef) = X1d
            NWtable(JNdef) = NW2

            PlaneYeCtTable(JNdef) = PlaneYeCt
            PlaneXeCtTable(JNdef) = PlaneXeCt
            JERtable(JNdef) = IERRAY(1)
            JERStable(JNdef) = IERRAY(2)
            JsetFlag(JNdef) = 1

        End If

	End Sub

    ''' <summary>
    ''' Runs the same stop-centre search and skew trace as above, with no cache lookup, no storage
    ''' and no iErrFlag. A trace error is reported as code 20 with a message only when PrinFlag is
    ''' nonzero.
    ''' </summary>
    Public Sub ChiefTrace_forOptimRay退避(ByRef Y0 As Object, ByRef X0 As Object, ByRef Z0 As Object, ByRef NW As Object, ByRef Y1 As Object, ByRef X1 As Object, ByRef PrinFlag As Object)
		Dim AL, Y, X, Z, CHF1, CHF2, CHT As Double
		Dim MSPRM2 As Short
		Dim K, L As Short
		Dim PCY, PCX, X1A, Y1A, Z1A As Double
		Dim RIMX1, RIMY1, RIMY2 As Double
		Dim I, N, NW2 As Short
        Dim Yt, Y1t, X1t, TAN As Double
        Dim Y1d, X1d As Double
        Dim PAI As Double
        Dim IERR As Short
        Dim MsgString As String

        Dim JERR, JERS As Short
		
		Dim RIMT1, RIMT2 As Double
		Dim NMIN As Short
		
		Dim G As Short

		Dim Y1k, X1k As Double
		Dim I1 As Short

		PAI = PAIU
		ChiefRayError = 0
		RayInterFace = 1
		I = 0
		OPDcalFlag = 0
        MSPRM2 = PrinFlag
		Y = Y0
		X = X0
		Z = Z0
		NW2 = NW
		Y1d = Y1
		X1d = X1
		'
		' Find a chief ray that passes through the center of the STOP surface.
		'
        Yt = Y
        Y1t = 0.0#
        TAN = 0.0#
        RAYCENstop(NW2, Yt, Y1t, Z, Y1k, X1k, Y1d, IERR, MSPRM2)

        If IERR Then
            JERR = 10
            JERS = 1
            ChiefRayError = 10
            If ChiefErrMessageDispFlag = 1 Then

            Else

                If IoptimState <> 3 And MsgEraceState <> 1 Then
                    If Language = "ENG" Then

                        MsgString = " Not comverged the iteration process to find the ray incident to the center of STOP surface.(Ctrace1)"

                    Else

                        MsgString = "絞り面の中心を通る光線を探す逐次近似が収束しませんでした(Ctrace1)"
                    End If

                    MsgBox(MsgString, , AppName)
                End If

            End If


            Exit Sub
        Else
            CHT = Y1d

            ChiefEntM = Ray(0, 12)
            ChiefExitL = Ray(Msurf - 1, 10)
            ChiefExitK = Ray(Msurf - 1, 11)
            ChiefExitM = Ray(Msurf - 1, 12)

            Chief1 = Y1d

            ''20160520

            RimYU1 = Y1k
            RimYL1 = X1k

            RAYsagittal(NW2, Yt, Y1t, Z, RIMY1, RIMY2, Y1d, IERR, MSPRM2)
            RimXU1 = RIMY1

            K = 0
            L = 1
            PCY = PlaneYeCt
            PCX = PlaneXeCt
            OPDcalFlag = 0
            TSKEW_forOptim(NW2, K, Y, X, Z, PCY, PCX, L, MSPRM2)

            JERR = IERRAY(1)
            JERS = IERRAY(2)

            ' When MSPRM2 is 0, a trace error falls through to the Else branch, so the end-surface
            ' values are read even then.
            If MSPRM2 <> 0 And JERR <> 0 Then
                ChiefRayError = 20
                If ChiefErrMessageDispFlag = 1 Then

                Else

                    If IoptimState <> 3 And MsgEraceState <> 1 Then
                        If Language = "ENG" Then

                            MsgString = " Not comverged the iteration process to find the ray incident to the center of STOP surface.(Ctrace2)"

                        Else

                            MsgString = "絞り面の中心を通る光線を探す逐次近似が収束しませんでした(Ctrace2)"
                        End If

                        MsgBox(MsgString, , AppName)
                    End If

                End If
            Else
                X1A = Ray(Msurf, 1)
                Y1A = Ray(Msurf, 2)
                ' Columns 4 and 5 of the last row are treated as degrees and scaled by PAI/180
                ' before the tangent is taken. The results stay local to this routine.
                TAN = Math.Tan(Ray(Msurf, 4) * PAI / 180.0#)
                RIMT1 = Math.Tan(Ray(Msurf, 5) * PAI / 180.0#)
            End If

        End If
	End Sub


End Module
