' Builds a spot diagram for lens optimisation by tracing a grid of rays from one object point
' through a circular pupil, then returns spot-size values through the ByRef outputs. A first pass
' traces wavelength 1 only. It fills the pupil and spot memories and stops early when no grid
' point falls in the pupil. A second pass retraces either every wavelength or only iOptWave and
' hands each wavelength's counts to StatSpdData2. Grid points are uniform pupil coordinates or,
' under aplanatic aiming with ObjNA above 0.1, uniform direction cosines projected onto the
' entrance-pupil plane; each point goes through VigCheck and then ComAnalysis.TSKEW_forOptim.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports System
Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices
Partial Module NMinterface
    '======================================================================================
    Private Sub OptimSPDNM2(ByRef NsaveFlg _
            , ByRef yobj, ByRef xobj, ByRef zobj _
            , ByRef SPDRout, ByRef SPDYout, ByRef SPDXout, ByRef iOptWave, ByRef iSPDError)
        '======================================================================================

        'iSPDerror
        '   1 : no ray succeeded to get trace data--SpdMemory
        iSPDError = 0

        'set default refraction calculation flag = 0
        ComAnalysis.RayInterFace = 0

        'Initialize the number of points of Pupil transferred 
        '  for the original or the opposite ray by astigmatism.
        ComAnalysis.NpupilDev = ComAnalysis.NpupilSPD

        Dim ComE As String, sPath As String
        Dim i As Short, j As Short, t As Short
        Dim zcos As Double, lamdaY As Double
        Dim Npupili As Object, Npupilii As Object
        Dim iWaveNbr As Short
        Dim iRay As Short = 0, iState As Short, iFlag As Short = 0
        ' iRange is the pupil radius and Jnr the grid pitch, both in the same coordinates as
        ' ypoint and xpoint handed to the trace.
        Dim iRange As Double, Jnr As Double
        Dim yCosLo As Double, yCosUp As Double, xCosLo As Double, xCosUp As Double, _
            yStep As Double, xStep As Double
        Dim yprime As Double, xprime As Double, ypoint As Double, xpoint As Double, _
            present As Double, SLAN As Double
        Dim iWave As Short, sp As Short, nRay As Short, iVig As Short
        Dim iWaveStart As Short, iWaveEnd As Short, sumWgt As Double

        'Number of points on a half of the pupil
        t = ComAnalysis.NpupilDev / 2
        ' From here any runtime error jumps to ComErr; t, set just above, is half the grid width
        ' converted to Short, so with NpupilDev = 20 each row tries at most 10 columns.
        On Error GoTo ComErr

        ' ASTOP also picks the pupil radius below: 0 selects SAY1, any other value SAY0.
        DEFINI.Nstop = ComAnalysis.ASTOP
        iWaveNbr = ComAnalysis.SPDwaveNbr

        ' iState = 1 and iFlag = 0 are set once and passed to every TSKEW_forOptim call in both
        ' passes without being reset.
        iState = 1

        '------------------------
        'Set Pupil Range of X-Y plane
        If ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP = 0 Then
            ' The telecentric flag does not change the outcome: every branch takes SAY1 when ASTOP
            ' is 0 and SAY0 otherwise, scaled by EntPupilScale.
            iRange = ComAnalysis.SAY1 * ComAnalysis.EntPupilScale
            ' Jnr is the pupil diameter divided by NpupilDev; for iRange = 10 and NpupilDev = 20,
            ' Jnr = 1.
            Jnr = iRange / (0.5 * ComAnalysis.NpupilDev)
        ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP <> 0 Then
            iRange = ComAnalysis.SAY0 * ComAnalysis.EntPupilScale
            Jnr = iRange / (0.5 * ComAnalysis.NpupilDev)
        Else
            If ComAnalysis.ASTOP = 0 Then
                iRange = ComAnalysis.SAY1 * ComAnalysis.EntPupilScale
                Jnr = iRange / (0.5 * ComAnalysis.NpupilDev)
            Else
                iRange = ComAnalysis.SAY0 * ComAnalysis.EntPupilScale
                Jnr = iRange / (0.5 * ComAnalysis.NpupilDev)
            End If
        End If

        'For the new Pupil coordinate based on the direction cosines
        If ComAnalysis.AplanaticAiming = 1 And ComAnalysis.ObjNA > 0.1 Then
            ' Direction-cosine limits for aplanatic aiming; rows span YcosLo to YcosUp and each
            ' row stops once x passes XcosUp.
            yCosLo = ComAnalysis.YcosLo
            yCosUp = ComAnalysis.YcosUp

            xCosLo = ComAnalysis.XcosLo
            xCosUp = ComAnalysis.XcosUp

            ' For example YcosLo = -0.3, YcosUp = 0.3 and NpupilDev = 20 give yStep = 0.03.
            yStep = (yCosUp - yCosLo) / ComAnalysis.NpupilDev
            xStep = (xCosUp - xCosLo) / ComAnalysis.NpupilDev
        End If

        ' The first pass traces wavelength 1 only; iWave is reused later as the loop variable of
        ' the second pass.
        iWave = 1
        'Initialize the counters of points of pupil
        sp = 0
        'Initialize the counters of traced rays
        nRay = 0

        'Set the starting value of Y pupil
        If ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
            ' Starting half a pitch below -iRange puts the first row, after the increment in the
            ' loop, at the cell centre -iRange + Jnr/2; with iRange 10 and Jnr 1 the rows run
            ' -9.5, -8.5 ... 9.5.
            ypoint = -iRange - Jnr * 0.5
        Else
            ' Same half-step offset in cosine space, so the first row lands at YcosLo + yStep/2.
            yprime = yCosLo - yStep * 0.5
            xprime = -xStep * 0.5
        End If

        '---------------------------
        'Start Spot plot
        For i = 1 To ComAnalysis.NpupilDev
            'Set the Y pupil and initialize the X pupil
            If ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                ' Each row moves one pitch in y; the x reset that follows puts the first column at
                ' +Jnr/2, so only the positive-x half of the pupil is sampled, from the centre
                ' outwards.
                ypoint = ypoint + Jnr
                'Initialize the pupil x-coordinate to the value of lower side.
                xpoint = -Jnr * 0.5
            Else
                yprime = yprime + yStep
                ' In cosine space the first column of each row likewise sits at xprime = xStep/2.
                xprime = -xStep * 0.5
            End If

            'Repeat section from the center to the end point of Pupil
            For j = 1 To t
                ' The column loop runs at most t times and leaves early once the next column would
                ' pass the edge; with iRange 10, Jnr 1 and t 10, the columns x = 0.5 ... 9.5 are
                ' tried.
                If ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                    xpoint = xpoint + Jnr

                    ' This checks x alone; the radius test below trims each row to the circle.
                    If xpoint > iRange Then
                        Exit For
                    End If
                Else
                    xprime = xprime + xStep
                    If xprime > xCosUp Then
                        Exit For
                    End If

                    ' Third direction cosine from the unit-length condition; when yprime^2 +
                    ' xprime^2 exceeds 1 no real ray exists, and since xprime only grows along a
                    ' row, the rest of the row is skipped.
                    zcos = 1 - (yprime ^ 2 + xprime ^ 2)
                    If zcos < 0 Then Exit For
                    zcos = System.Math.Sqrt(zcos)

                    ' When Th(0) + EntPupil is negative, zcos takes that sign too, so
                    ' distance/zcos stays positive and ypoint - yobj keeps the sign of yprime.
                    If DEFINI.Th(0) + ComAnalysis.EntPupil < 0.0# Then zcos = -zcos

                    ' Projects the ray with cosines (yprime, xprime, zcos) from the object point
                    ' onto the plane at distance Th(0) + EntPupil; distance 100, yprime 0.1 and
                    ' zcos 0.995 give ypoint about 10.05 + yobj.
                    ypoint = (DEFINI.Th(0) + ComAnalysis.EntPupil) * yprime / zcos + yobj
                    xpoint = (DEFINI.Th(0) + ComAnalysis.EntPupil) * xprime / zcos + xobj
                End If

                present = System.Math.Sqrt(xpoint * xpoint + ypoint * ypoint)

                'We compose only the circle pattern here
                If present <= iRange Then
                    ' sp counts grid points inside the circle, traced or not, while nRay counts
                    ' only rays that return without error, so sp is never below nRay.
                    sp = sp + 1
                    'Initialize memories for one point spot
                    ComAnalysis.SpdMemory(sp, 0) = 0
                    ' Entries are cleared first so every counted point has a defined status even
                    ' if its trace fails.
                    ComAnalysis.IPupilMemory(sp) = 0
                    ComAnalysis.SPDtran(sp, iWave) = 0

                    iRay = 1
                    '  Slant angle setting
                    SLAN = 0.0#

                    If ComAnalysis.IncidentTelecen = 1 Then
                        ' lamdaY equals ypoint in both branches and is the y coordinate handed to
                        ' the trace together with xpoint.
                        lamdaY = ypoint
                    Else
                        lamdaY = ypoint
                    End If

                    ComAnalysis.OPDcalFlag = 0

                    ' A non-zero VigCheck result sets both IERRAY slots to -1 without tracing, so
                    ' the status check below handles the point as a failed ray.
                    iVig = VigCheck(iRange, yobj, ypoint, xpoint)
                    If iVig <> 0 Then
                        'Vignetting
                        ComAnalysis.IERRAY(1) = -1
                        ComAnalysis.IERRAY(2) = -1
                    Else
                        ' RayInterFace is put back to its pre-trace value after each call, so each
                        ' ray starts from the 0 set at the top of the routine.
                        ComAnalysis.tempRayInterFace = ComAnalysis.RayInterFace
                        ComAnalysis.TSKEW_forOptim(iWave, iRay _
                                , yobj, xobj, zobj _
                                , lamdaY, xpoint, iState, iFlag)
                        ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace
                    End If

                    If ComAnalysis.IERRAY(1) = 0 Then
                        ' SpdMemory columns: 0 status, 1-2 pupil y and x, 3-4 image offsets from
                        ' the chief ray, 5 OPD, 6-8 direction vectors, all read from DataMemory
                        ' row Msurf right after the trace.
                        nRay = nRay + 1
                        ComAnalysis.SpdMemory(sp, 0) = 0
                        ComAnalysis.SpdMemory(sp, 1) = ypoint
                        ComAnalysis.SpdMemory(sp, 2) = xpoint
                        'On the Y-Z plane
                        '----------------
                        'Following two values are offered the unit is mm
                        ComAnalysis.SpdMemory(sp, 3) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                        'On the X-Z plane
                        ComAnalysis.SpdMemory(sp, 4) = DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
                        ' SpdMemory is overwritten on every pass, so the chief-ray offsets are
                        ' also kept per wavelength, indexed by grid point sp.
                        ComAnalysis.SPDYsave(sp, iWave) = ComAnalysis.SpdMemory(sp, 3)
                        ComAnalysis.SPDXsave(sp, iWave) = ComAnalysis.SpdMemory(sp, 4)

                        '----------------
                        'OPD in units of the wavelength
                        ComAnalysis.SpdMemory(sp, 5) = ComAnalysis.OPDval * 1000.0# / ComAnalysis.WaveLen(DEFINI.WaveNbrV)

                        'The surface vectors of Z & Y & X coodinates on the focal plane
                        ComAnalysis.SpdMemory(sp, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                        ComAnalysis.SpdMemory(sp, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                        ComAnalysis.SpdMemory(sp, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)

                        'Set the position on each point of the pupils
                        'y
                        ComAnalysis.PupilMemory(sp, 1) = ypoint
                        'x
                        ComAnalysis.PupilMemory(sp, 2) = xpoint

                        '------------------
                        'Save data to NS...
                        If NsaveFlg <> 0 Then
                            ' Save arrays are indexed by nRay, so they hold only good rays with no
                            ' gaps; each NsaveFlg slot keeps a separate set, and absolute image
                            ' coordinates are stored here, not chief-ray offsets.
                            SaveSPDY(NsaveFlg, iWave, nRay) = DEFINI.DataMemory(DEFINI.Msurf, 1)
                            SaveSPDX(NsaveFlg, iWave, nRay) = DEFINI.DataMemory(DEFINI.Msurf, 2)
                            SaveSPDL(NsaveFlg, iWave, nRay) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                            SaveSPDK(NsaveFlg, iWave, nRay) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                            SaveSPDM(NsaveFlg, iWave, nRay) = DEFINI.DataMemory(DEFINI.Msurf, 12)
                        End If

                    Else
                        'Error Ray
                        ComAnalysis.SpdMemory(sp, 0) = ComAnalysis.IERRAY(2)
                        ' Failed or vignetted rays keep their grid position and the IERRAY(2)
                        ' code, which is then copied to SPDtran for this point.
                        ComAnalysis.IPupilMemory(sp) = ComAnalysis.IERRAY(2)

                        'Set the position of each point of the pupils
                        'y
                        ComAnalysis.PupilMemory(sp, 1) = ypoint
                        'x
                        ComAnalysis.PupilMemory(sp, 2) = xpoint
                    End If

                    'Record SPD value to Buffergraph
                    ComAnalysis.SPDtran(sp, iWave) = ComAnalysis.SpdMemory(sp, 0)
                End If
            Next

        Next

        'Save NSPD to NSPDsave and NSPDtran
        Npupili = sp
        ' NSPDsave holds the grid points inside the circle and NSPDtran the good rays; NiSave is
        ' written even when NsaveFlg is 0, using slot 0.
        Npupilii = nRay
        ComAnalysis.NSPDsave(iWave) = sp
        ComAnalysis.NSPDtran(iWave) = nRay

        NiSave(NsaveFlg, iWave) = nRay

        ' Npupili is sp, so this fires only when no grid point lies in the circle, for example
        ' when NpupilDev is 0 and the loops never run; a radius of 1.0E+15 is returned and the
        ' second pass is skipped.
        If Npupili <= 0 Then
            'set the flag and set the default cursol.
            iSPDError = 1
            Cursor.Current = Cursors.Default
            SPDRout = 1.0E+15
            Exit Sub
        End If

        '---------------------------
        'Set the wave length to be calculate
        'in order to calculate SPD and SPD value
        If iOptWave = 0 Then
            ' iOptWave = 0 selects every wavelength from 1 to DEFINI.Nwave; any other value
            ' retraces only that wavelength.
            iWaveStart = 1
            iWaveEnd = DEFINI.Nwave
        Else
            iWaveStart = iOptWave
            iWaveEnd = iOptWave
        End If

        ComAnalysis.SPDR(0) = 0.0#
        ComAnalysis.SPDX(0) = 0.0#
        ComAnalysis.SPDY(0) = 0.0#
        sumWgt = 0

        For iWave = iWaveStart To iWaveEnd
            'Abs Weight
            sumWgt = sumWgt + ComAnalysis.WaveWgt(iWave)
        Next

        ' The grid is rebuilt from the same iRange, Jnr and cosine steps, so each wavelength is
        ' sampled at the same points; only the traced wavelength changes.
        For iWave = iWaveStart To iWaveEnd
            '----------------------------
            'Initialize counter and starting point of pupil
            '   to the first memory address.
            sp = 0
            nRay = 0

            'Set the starting value of Y pupil
            If ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                ypoint = -iRange - Jnr * 0.5
            Else
                yprime = yCosLo - yStep * 0.5
                xprime = -xStep * 0.5
                zcos = System.Math.Sqrt(1 - (yprime ^ 2 + xprime ^ 2))

                If DEFINI.Th(0) + ComAnalysis.EntPupil < 0.0# Then zcos = -zcos

                ypoint = (DEFINI.Th(0) + ComAnalysis.EntPupil) * yprime / zcos + yobj
                xpoint = (DEFINI.Th(0) + ComAnalysis.EntPupil) * xprime / zcos + xobj
            End If

            For i = 1 To ComAnalysis.NpupilDev
                'Set the Y pupil and initialize the X pupil
                If ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                    ypoint = ypoint + Jnr
                    xpoint = -Jnr * 0.5
                Else
                    yprime = yprime + yStep
                    xprime = -xStep * 0.5
                End If

                'Repeat section from the center to the end point of Pupil
                For j = 1 To t

                    If ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                        xpoint = xpoint + Jnr

                        If xpoint > iRange Then
                            Exit For
                        End If
                    Else
                        xprime = xprime + xStep
                        If xprime > xCosUp Then
                            Exit For
                        End If

                        zcos = 1 - (yprime ^ 2 + xprime ^ 2)
                        If zcos < 0 Then Exit For
                        zcos = System.Math.Sqrt(zcos)
                        If DEFINI.Th(0) + ComAnalysis.EntPupil < 0.0# Then zcos = -zcos

                        ypoint = (DEFINI.Th(0) + ComAnalysis.EntPupil) * yprime / zcos + yobj
                        xpoint = (DEFINI.Th(0) + ComAnalysis.EntPupil) * xprime / zcos + xobj
                    End If

                    present = System.Math.Sqrt(xpoint * xpoint + ypoint * ypoint)

                    'We compose only the circle pattern here
                    If present <= iRange Then
                        ' Unlike the first pass, PupilMemory and IPupilMemory are not written
                        ' here, so they keep the wavelength 1 values.
                        sp = sp + 1
                        '-----------------

                        'Initialize memories for one point spot
                        ComAnalysis.SpdMemory(sp, 0) = 0
                        ComAnalysis.SPDtran(sp, iWave) = 0

                        iRay = 1

                        '  Slant angle setting
                        SLAN = 0.0#

                        If ComAnalysis.IncidentTelecen = 1 Then
                            lamdaY = ypoint
                        Else
                            lamdaY = ypoint
                        End If

                        ComAnalysis.OPDcalFlag = 0

                        ' Vignetting and the RayInterFace restore work exactly as in the first
                        ' pass.
                        iVig = VigCheck(iRange, yobj, ypoint, xpoint)
                        If iVig <> 0 Then
                            'Vignetting
                            ComAnalysis.IERRAY(1) = -1
                            ComAnalysis.IERRAY(2) = -1
                        Else
                            ComAnalysis.tempRayInterFace = ComAnalysis.RayInterFace
                            ComAnalysis.TSKEW_forOptim(iWave, iRay _
                                    , yobj, xobj, zobj _
                                    , lamdaY, xpoint, iState, iFlag)
                            ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace
                        End If

                        If ComAnalysis.IERRAY(1) = 0 Then
                            nRay = nRay + 1
                            ComAnalysis.SpdMemory(sp, 0) = 0
                            ComAnalysis.SpdMemory(sp, 1) = ypoint
                            ComAnalysis.SpdMemory(sp, 2) = xpoint
                            'On the Y-Z plane
                            '----------------
                            'Following two values are offered the unit is mm
                            ComAnalysis.SpdMemory(sp, 3) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                            'On the X-Z plane
                            ComAnalysis.SpdMemory(sp, 4) = DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
                            ComAnalysis.SPDYsave(sp, iWave) = ComAnalysis.SpdMemory(sp, 3)
                            ComAnalysis.SPDXsave(sp, iWave) = ComAnalysis.SpdMemory(sp, 4)

                            '----------------
                            'OPD in units of the wavelength
                            ComAnalysis.SpdMemory(sp, 5) = ComAnalysis.OPDval * 1000.0# / ComAnalysis.WaveLen(DEFINI.WaveNbrV)

                            'The surface vectors of Z & Y & X coodinates on the focal plane
                            ComAnalysis.SpdMemory(sp, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                            ComAnalysis.SpdMemory(sp, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                            ComAnalysis.SpdMemory(sp, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)

                            '------------------
                            'Save data to NS...
                            If NsaveFlg <> 0 Then
                                ' nRay restarts at 0 for each wavelength, so every wavelength's
                                ' save slots start from index 1.
                                SaveSPDY(NsaveFlg, iWave, nRay) = DEFINI.DataMemory(DEFINI.Msurf, 1)
                                SaveSPDX(NsaveFlg, iWave, nRay) = DEFINI.DataMemory(DEFINI.Msurf, 2)
                                SaveSPDL(NsaveFlg, iWave, nRay) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                                SaveSPDK(NsaveFlg, iWave, nRay) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                                SaveSPDM(NsaveFlg, iWave, nRay) = DEFINI.DataMemory(DEFINI.Msurf, 12)
                            End If
                        Else
                            'Error Ray
                            ComAnalysis.SpdMemory(sp, 0) = ComAnalysis.IERRAY(2)
                        End If

                        'Record SPD value to Buffergraph
                        ComAnalysis.SPDtran(sp, iWave) = ComAnalysis.SpdMemory(sp, 0)
                    End If
                Next j
            Next i

            ' These per-wavelength counts replace the wavelength 1 counts stored after the first
            ' pass when wavelength 1 is retraced.
            NiSave(NsaveFlg, iWave) = nRay
            ComAnalysis.NSPDsave(iWave) = sp
            ComAnalysis.NSPDtran(iWave) = nRay

            Npupili = sp
            Npupilii = nRay
            ComAnalysis.Npupili(iWave) = Npupili
            ComAnalysis.Npupilii(iWave) = Npupilii

            ' StatSpdData2 receives the wavelength mode, the current wavelength and its in-circle
            ' point count sp, not the good-ray count.
            StatSpdData2(iOptWave, iWave, Npupili)

        Next iWave

        If iOptWave = 0 Then
            SPDRout = ComAnalysis.SPDR(0)
            SPDXout = ComAnalysis.SPDX(0)
            SPDYout = ComAnalysis.SPDY(0)
        Else
            SPDRout = ComAnalysis.SPDR(iOptWave)
            SPDXout = ComAnalysis.SPDX(iOptWave)
            SPDYout = ComAnalysis.SPDY(iOptWave)
        End If
        If NsaveFlg <> 0 Then
            SaveSPDR(NsaveFlg) = SPDRout
            SaveSPDRy(NsaveFlg) = SPDYout
            SaveSPDRx(NsaveFlg) = SPDXout
        End If
        ' Normal exit; without it control would fall into the error handler.
        Exit Sub

ComErr:
        ' iSPDError receives the wavelength index in effect at the failure, which is 1 for any
        ' error in the first pass.
        iSPDError = iWave
        ' The cursor is restored and file number 9 closed before the message box is shown.
        Cursor.Current = Cursors.Default
        FileClose(9)

        ' 76 is the runtime "path not found" error; the message appends sPath.
        If Err.Number = 76 Then
            ' Path not found.
            MsgBox("パスが見つかりません。" & vbCrLf & sPath, MsgBoxStyle.OkOnly, DEFINI.AppName)
        Else
            ' Every other error gets a generic message naming the routine.
            ComE = "予期しないエラーが発生しました--SPDplotApl"

            MsgBox(ComE, MsgBoxStyle.OkOnly, DEFINI.AppName)
        End If
    End Sub

End Module
