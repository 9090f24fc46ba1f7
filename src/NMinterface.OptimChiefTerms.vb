' Each routine computes one chief-ray merit value for optimization, and the TypeW code picks which
' one: percent distortion, focus offsets of neighbouring rays, or a lateral shift between NLENS
' settings. Every routine first traces the chief ray from the scaled object point with
' ChiefTrace_forOptimRay. If that trace fails, it returns with iErrFlag = 1 and Result left at the
' 1.0E+15 sentinel. Otherwise it copies the last-surface row of Ray into ChiefMemory, then traces
' again with TSKEW or TSKEW_forOptim and compares the new Ray row with the saved chief data. They
' share module-level state (Ray, ChiefMemory, IERRAY, RayInterFace, tempRayInterFace, Nstop,
' ICENT). ChiefMemory must be filled before the second trace because that trace overwrites Ray.
Partial Module NMinterface

#Region "Optimization"

    ''' <summary>
    ''' Returns percent distortion for "CH_DIS%". For the seven-character codes "CH_ASM ", "CH_ASS
    ''' ", "CH_ASD " and "CH_ASZ " it returns the Y focus offset, the X offset, their difference or
    ''' their mean. Any other code, or a failed chief trace, leaves Result at 1.0E+15.
    ''' </summary>
    Private Sub OptimChief_DisAst(ByRef TypeW As String, ByRef RayObjY As Double, ByRef RayObjX As Double, ByRef iErrFlag As Integer, ByRef Result As Double)

        'Chief ray optimization for distortion with Astigmatim correction mode
        Result = 1.0E+15

        Dim ThisRayObjY, ThisRayObjX, ThisObjPointDen As Double
        Dim NewRayObjY, NewRayObjX As Double
        Dim SaveRayObjY, SaveRayObjX, SaveObjPointDen As Double
        Dim SaveNewRayObjY, SaveNewRayObjX As Double
        Dim ScaledObjY, ScaledObjX, ScaledObjDen As Double
        Dim ScaledPupY, ScaledPupX As Double
        Dim NLENS, ICN, IC, JSTRT As Short
        Dim ANG, YANG As Double

        'Set on wait cursor and initialize values
        SaveRayObjY = RayObjY
        SaveRayObjX = RayObjX
        SaveNewRayObjY = 0.0
        SaveNewRayObjX = 0.0
        iErrFlag = 0

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Set default values for relaxations
        ThisRayObjY = RayObjY
        ThisRayObjX = RayObjX
        ThisObjPointDen = 0.0

        RayObjYtemp = ThisRayObjY
        RayObjXtemp = ThisRayObjX
        NewRayObjY = 0.0
        NewRayObjX = 0.0

        WaveNbrV = 1
        ' Object coordinates are multiplied by SCY0 before tracing; the scaled pupil values set
        ' just below are not passed to the chief trace.
        ScaledObjY = ThisRayObjY * SCY0
        ScaledObjX = ThisRayObjX * SCY0
        ScaledObjDen = ThisObjPointDen * SCY0
        If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
            ScaledPupY = NewRayObjY * SAY0
            ScaledPupX = NewRayObjX * SAY0
        End If

        'Rayinterface required during optimization
        RayInterFace = 1

        Nstop = ASTOP
        NLENS = 1
        ICENT = 1
        IC = 0
        If ASTOP >= 1 Then IC = 1
        ICN = 0
        ANG = 0.0
        YANG = 0.0

        'Call ray trace
        ChiefTrace_forOptimRay(RayObjY, iErrFlag, ScaledObjY, ScaledObjX,
            ScaledObjDen, NLENS, ANG, YANG, ICN)

        'If Chief Ray error
        If ChiefRayError <> 0 Then
            ' A failed chief trace ends the routine here with iErrFlag = 1 and Result still at the
            ' sentinel; RayInterFace is put back from tempRayInterFace.
            RayInterFace = tempRayInterFace
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            iErrFlag = 1
            ThisRayObjY = SaveRayObjY
            ThisRayObjX = SaveRayObjX
            ThisObjPointDen = SaveObjPointDen
            NewRayObjY = SaveNewRayObjY
            NewRayObjX = SaveNewRayObjX
            Exit Sub
        End If

        'Save the chief ray data
        Dim M1 As Integer
        ' Columns 0 to 12 of the chief ray's last-surface row are kept in ChiefMemory, since any
        ' later trace replaces the contents of Ray.
        For M1 = 0 To 12
            ChiefMemory(M1) = Ray(Msurf, M1)
        Next

        'Initialize the plot variables if optimization fail
        iErrFlag = 0
        ' Clearing tempRayInterFace here means the restore at the end of the routine leaves
        ' RayInterFace at 0 on the success path.
        tempRayInterFace = 0
        PLChiefErCode1 = 0.0
        PLChiefErSurf1 = 0.0

        ' Plot values start at the sentinel so they read as failed unless something later replaces
        ' them.
        PLAstY1 = 1.0E+15
        PLAstX1 = 1.0E+15
        PLAstD1 = 1.0E+15
        PLDist1 = 1.0E+15

        'Call ray trace
        NLENS = 1
        RayObjYtemp = RayObjY
        RayObjXtemp = 0.0
        ' Only the Y object height is used from here on: X and the third object coordinate are
        ' zeroed and DefocusZ is cleared, so DELY below reduces to PCY(Msurf) * ScaledObjY /
        ' PCY(0).
        ScaledObjY = RayObjY * SCY0
        ScaledObjX = 0.0
        ScaledObjDen = 0.0
        DefocusZ = 0.0
        RayInterFace = 1
        PLChiefErCode1 = 0.0
        PLChiefErSurf1 = 0.0
        Nstop = ASTOP
        ICENT = 1
        IC = 0
        Dim IERY2, IERX2, ICRY2 As Short
        IERY2 = IERRAY(1)
        IERX2 = IERRAY(2)
        ICRY2 = 0
        If (TypeW = "CH_DIS%") Then
            Dim DEFO, DELY As Double
            DEFO = 1.0E+15
            ' DELY scales PCY(Msurf) by the ratio of object height to PCY(0), and DEFO is the
            ' chief ray's height departure from it in percent. Example: PCY(0) = 5, PCY(Msurf) =
            ' 10, ScaledObjY = 5 and Ray(Msurf,1) = 10.2 give DELY = 10 and DEFO = 2. With
            ' ScaledObjY = 0 the result stays 1.0E+15.
            DELY = (PCY(Msurf) + DefocusZ * PUCY(Msurf - 1)) _
                * ScaledObjY / PCY(0)
            If ScaledObjY <> 0.0 Then
                DEFO = Ray(Msurf, 1) - DELY
                DEFO = DEFO / DELY
                DEFO = DEFO * 100.0
            End If
            Result = DEFO
        Else
            Dim ASTIG_Y, ASTIG_X As Double
            Dim Y2, X2, TAN1, TAN2 As Double
            ' The chief ray's image heights and slopes (angles taken in degrees from columns 4 and
            ' 5) are captured before TSKEW overwrites Ray.
            Y2 = Ray(Msurf, 1)
            X2 = Ray(Msurf, 2)
            TAN1 = Math.Tan(Ray(Msurf, 4) * Pi / 180)
            TAN2 = Math.Tan(Ray(Msurf, 5) * Pi / 180)
            Dim NCT As Short
            Dim PlaneY, PlaneX As Double
            JSTRT = 0
            OPDcalFlag = 0
            TFSSFS = 0
            NCT = 1
            PlaneY = PlaneYeCt
            PlaneX = PlaneXeCt
            ' A neighbouring ray is traced with its pupil Y raised by 0.000001 from PlaneYeCt, so
            ' its small height and slope change against the chief ray locates a focus.
            Call TSKEW(NCT, IC, ScaledObjY, ScaledObjX, ScaledObjDen,
                PlaneY + 0.000001, PlaneX, JSTRT, ICRY2)
            If IERRAY(1) = 0 Then
                yIMG = Ray(Msurf, 1)
                Dim TAN3 As Double
                TAN3 = Math.Tan(Ray(Msurf, 4) * Pi / 180)
                ASTIG_Y = 0.0
                ' ASTIG_Y is the negated height gap divided by the slope gap, which gives where
                ' the two rays cross, measured along the axis from the image surface. Example:
                ' yIMG - Y2 = 0.001 and TAN3 - TAN1 = -0.002 give 0.5. Parallel rays give 0.
                If TAN3 <> TAN1 Then ASTIG_Y = -(yIMG - Y2) / (TAN3 - TAN1)
            Else
                ' On a failed trace ASTIG_Y keeps its default of 0 and only iErrFlag reports the
                ' failure, so Result is still assigned below.
                iErrFlag = 1
            End If

            'Astigmatism in X
            Call TSKEW(NCT, IC, ScaledObjY, ScaledObjX, ScaledObjX,
                PlaneY, PlaneX + 0.000001, JSTRT, ICRY2)
            ' The same construction in X, with the offset on pupil X and using column 2 heights
            ' and column 5 slopes.
            If IERRAY(1) = 0 Then
                xIMG = Ray(Msurf, 2)
                Dim TAN4 As Double
                TAN4 = Math.Tan(Ray(Msurf, 5) * Pi / 180)
                ASTIG_X = 0.0
                If TAN4 <> TAN2 Then ASTIG_X = -(xIMG - X2) / (TAN4 - TAN2)
            Else
                iErrFlag = 1
            End If

            'Return the required value
            If TypeW = "CH_ASM " Then
                ' Codes must match exactly, including the trailing space; an unlisted code leaves
                ' Result at 1.0E+15.
                Result = ASTIG_Y
            ElseIf TypeW = "CH_ASS " Then
                Result = ASTIG_X
            ElseIf TypeW = "CH_ASD " Then
                Result = ASTIG_Y - ASTIG_X
            ElseIf TypeW = "CH_ASZ " Then
                Result = (ASTIG_Y + ASTIG_X) / 2.0
            End If
        End If

        RayInterFace = tempRayInterFace

    End Sub

    ''' <summary>
    ''' Traces the chief ray at NLENS 1, then traces again from the same object point with zero
    ''' pupil coordinates at NLENS 2 ("CH_LC2 ") or 3 ("CH_LC3 "). Returns the difference in image Y
    ''' between the second trace and the first.
    ''' </summary>
    Private Sub OptimChief_PLC(ByRef TypeW As String, ByRef RayObjY As Double, ByRef RayObjX As Double, ByRef iErrFlag As Integer, ByRef Result As Double)

        Result = 1.0E+15

        Dim ThisRayObjY, ThisRayObjX, ThisObjPointDen As Double
        Dim NewRayObjY, NewRayObjX As Double
        Dim SaveRayObjY, SaveRayObjX, SaveObjPointDen As Double
        Dim SaveNewRayObjY, SaveNewRayObjX As Double
        Dim ScaledObjY, ScaledObjX, ScaledObjDen As Double
        Dim ScaledPupY, ScaledPupX As Double
        Dim NLENS, ICN, IC, JSTRT As Short
        Dim ANG, YANG As Double

        'Set on wait cursor and initialize values
        SaveRayObjY = RayObjY
        SaveRayObjX = RayObjX
        SaveNewRayObjY = 0.0
        SaveNewRayObjX = 0.0
        iErrFlag = 0

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Set default values for relaxations
        ThisRayObjY = RayObjY
        ThisRayObjX = RayObjX
        ThisObjPointDen = 0.0

        RayObjYtemp = ThisRayObjY
        RayObjXtemp = ThisRayObjX
        NewRayObjY = 0.0
        NewRayObjX = 0.0

        ScaledObjY = ThisRayObjY * SCY0
        ScaledObjX = ThisRayObjX * SCY0
        ScaledObjDen = ThisObjPointDen * SCY0
        If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
            ScaledPupY = NewRayObjY * SAY0
            ScaledPupX = NewRayObjX * SAY0
        End If

        'Rayinterface required during optimization
        RayInterFace = 1

        Nstop = ASTOP
        NLENS = 1
        ICENT = 1
        IC = 0
        If ASTOP >= 1 Then IC = 1
        ' ICN is 1 here, where OptimChief_DisAst passes 0.
        ICN = 1
        ANG = 0.0
        YANG = 0.0

        'Call ray trace
        ChiefTrace_forOptimRay(RayObjY, iErrFlag, ScaledObjY, ScaledObjX,
            ScaledObjDen, NLENS, ANG, YANG, ICN)

        'If Chief Ray error
        If ChiefRayError <> 0 Then
            RayInterFace = tempRayInterFace
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            iErrFlag = 1
            ThisRayObjY = SaveRayObjY
            ThisRayObjX = SaveRayObjX
            ThisObjPointDen = SaveObjPointDen
            NewRayObjY = SaveNewRayObjY
            NewRayObjX = SaveNewRayObjX
            Exit Sub
        End If

        'Save the chief ray data
        Dim M1 As Integer
        ' ChiefMemory(1) keeps the first trace's image Y as the reference for the subtraction at
        ' the end.
        For M1 = 0 To 12
            ChiefMemory(M1) = Ray(Msurf, M1)
        Next

        'Call ray trace
        DefocusZ = 0.0
        ' RayInterFace is set to 0 for the second trace and is not restored afterwards, so a
        ' successful call returns with it at 0.
        RayInterFace = 0
        PLChiefErCode1 = 0.0
        PLChiefErSurf1 = 0.0
        Nstop = ASTOP
        ICENT = 1
        IC = 0
        ICN = 1
        ANG = 0.0
        YANG = 0.0
        ' The second ray starts at the pupil origin, and JSTRT = 1 is passed where the other two
        ' routines pass 0.
        ScaledPupY = 0.0 * SAY0
        ScaledPupX = 0.0 * SAY0
        JSTRT = 1
        ' Only these exact codes change NLENS; any other code keeps the 1 set for the chief trace.
        If TypeW = "CH_LC2 " Then
            NLENS = 2
        ElseIf TypeW = "CH_LC3 " Then
            NLENS = 3
        End If
        ' If IERRAY(1) is 0, Result is the second trace's image Y minus the stored chief Y.
        ' Example: 10.004 - 10.000 gives 0.004. A failed second trace gives 1.0E+15 without
        ' setting iErrFlag.
        Call TSKEW_forOptim(NLENS, IC, ScaledObjY, ScaledObjX, ScaledObjDen,
            ScaledPupY, ScaledPupX, JSTRT, ICN)

        'If Not ray error
        If IERRAY(1) = 0 Then Result = Ray(Msurf, 1) - ChiefMemory(1) _
        Else Result = 1.0E+15

    End Sub

    ''' <summary>
    ''' Finds where a ray offset by 0.000001 in pupil Y crosses the chief ray stored from the NLENS
    ''' 1 trace, measured from the image surface. The offset ray is traced at NLENS 2 ("SYSAC2 ") or
    ''' 3 ("SYSAC3 "). Any trace failure returns 1.0E+15.
    ''' </summary>
    Private Sub OptimChief_SysAC(ByRef TypeW As String, ByRef RayObjY As Double, ByRef RayObjX As Double, ByRef iErrFlag As Integer, ByRef Result As Double)

        Dim ThisRayObjY, ThisRayObjX, ThisObjPointDen As Double
        Dim NewRayObjY, NewRayObjX As Double
        Dim SaveRayObjY, SaveRayObjX, SaveObjPointDen As Double
        Dim SaveNewRayObjY, SaveNewRayObjX As Double
        Dim ScaledObjY, ScaledObjX, ScaledObjDen As Double
        Dim ScaledPupY, ScaledPupX As Double
        Dim NLENS, ICN, IC, JSTRT As Short
        Dim ANG, YANG As Double
        Dim M1 As Integer

        'Set on wait cursor and initialize values
        SaveRayObjY = RayObjY
        SaveRayObjX = RayObjX
        SaveNewRayObjY = 0.0
        SaveNewRayObjX = 0.0
        iErrFlag = 0
        Result = 1.0E+15

        'Initialize DataMemory array w/ 1E+15
        For M1 = 1 To Msurf
            DataMemory(M1, 1) = 1.0E+15
            DataMemory(M1, 2) = 1.0E+15
            DataMemory(M1, 3) = 1.0E+15
            DataMemory(M1, 4) = 1.0E+15
            DataMemory(M1, 5) = 1.0E+15
            DataMemory(M1, 6) = 1.0E+15
            DataMemory(M1, 7) = 1.0E+15
            DataMemory(M1, 8) = 1.0E+15
        Next M1

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Set default values for relaxations
        ThisRayObjY = RayObjY
        ThisRayObjX = RayObjX
        ThisObjPointDen = 0.0

        RayObjYtemp = ThisRayObjY
        RayObjXtemp = ThisRayObjX
        NewRayObjY = 0.0
        NewRayObjX = 0.0

        WaveNbrV = 1
        ScaledObjY = ThisRayObjY * SCY0
        ScaledObjX = ThisRayObjX * SCY0
        ScaledObjDen = ThisObjPointDen * SCY0
        If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
            ScaledPupY = NewRayObjY * SAY0
            ScaledPupX = NewRayObjX * SAY0
            NLENS = WaveNbrV
        End If

        'Rayinterface required during optimization
        RayInterFace = 1

        Nstop = ASTOP
        NLENS = 1
        ICENT = 1
        IC = 0
        If ASTOP >= 1 Then IC = 1
        ICN = 1
        ANG = 0.0
        YANG = 0.0

        'Call ray trace
        ChiefTrace_forOptimRay(RayObjY, iErrFlag, ScaledObjY, ScaledObjX,
            ScaledObjDen, NLENS, ANG, YANG, ICN)

        'If Chief Ray error
        If ChiefRayError <> 0 Then
            RayInterFace = tempRayInterFace
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            iErrFlag = 1
            ThisRayObjY = SaveRayObjY
            ThisRayObjX = SaveRayObjX
            ThisObjPointDen = SaveObjPointDen
            NewRayObjY = SaveNewRayObjY
            NewRayObjX = SaveNewRayObjX
            Exit Sub
        End If

        'Save the chief ray data
        For M1 = 0 To 12
            ChiefMemory(M1) = Ray(Msurf, M1)
        Next

        'Initialize the plot variables if optimization fail
        iErrFlag = 0
        ' Here tempRayInterFace takes the current RayInterFace of 1, so the restore at the end
        ' leaves RayInterFace at 1.
        tempRayInterFace = RayInterFace
        PLChiefErCode1 = 0.0
        PLChiefErSurf1 = 0.0

        PLAstY1 = 1.0E+15
        PLAstX1 = 1.0E+15
        PLAstD1 = 1.0E+15
        PLDist1 = 1.0E+15

        If TypeW = "SYSAC2 " Then
            NLENS = 2
        ElseIf TypeW = "SYSAC3 " Then
            NLENS = 3
        End If

        'Call ray trace
        ScaledPupY = 0.000001
        ' A pupil Y of 0.000001 makes the second ray a near neighbour of the chief ray; JSTRT is
        ' not assigned in this routine, so its default of 0 is passed.
        ScaledPupX = 0.0
        IC = 0
        Call TSKEW_forOptim(NLENS, IC, ScaledObjY, ScaledObjX, ScaledObjDen,
            ScaledPupY, ScaledPupX, JSTRT, ICN)

        'SYSAST
        If IERRAY(1) = 0 Then

            ' These lines run only when IERRAY(1) is 0, so slot 11 of row NLENS records a zero
            ' error code together with IERRAY(2).
            PLFanYErCode(NLENS, 11) = IERRAY(1)
            PLFanYErSurf(NLENS, 11) = IERRAY(2)

            Dim Y2, TAN1, TAN2, Y1 As Double
            Y1 = ChiefMemory(1)
            Y2 = Ray(Msurf, 1)
            TAN1 = Math.Tan(ChiefMemory(4) * Pi / 180)
            TAN2 = Math.Tan(Ray(Msurf, 4) * Pi / 180)
            Result = 0.0
            ' Same crossing formula as the astigmatism terms, but the reference height and slope
            ' come from ChiefMemory (the NLENS 1 chief trace) rather than the current Ray.
            ' Example: Y2 - Y1 = 0.002 and TAN2 - TAN1 = 0.004 give -0.5. Equal slopes give 0.
            If TAN2 <> TAN1 Then Result = -(Y2 - Y1) / (TAN2 - TAN1)
        Else
            Result = 1.0E+15
        End If

        RayInterFace = tempRayInterFace

    End Sub

#End Region

End Module
