' Draws a fan of rays for each requested object point. For each point, ChiefTrace traces the chief
' ray first. If that succeeds, the DataMemory surface table is snapshotted, and
' DrawRaysNbrV(IRAYDW) rays are traced with TSKEW and plotted through PlotSingleRay1. The table is
' then restored and the chief ray can be plotted. Ray start values come from one of three schemes:
' RayAiming = 1 aims through RayStop or RayStopEP; AplanaticAiming with ObjNA above 0.1 steps
' direction cosines from AplanaticRef; otherwise start values are stepped linearly between the
' DrawRefVL and DrawRefVU limits. RayInterFace and EntPupil are shared state that the routine
' changes and puts back on exit.
#Region "Imports"
Imports System
Imports System.Math
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Drawing.Drawing2D
#End Region

#Region "ZEMAX_Function"

Partial Friend Class GraphReport
    Inherits System.Windows.Forms.Form

#Region "Ray Trace"

    '[ PURPOSE ]: Chief Ray Trace
    Private Sub DrawRaysAplanatic()

        Dim IRAYDW As Short                  'Chief Ray Trace Mode 1:Draw
        Dim II As Double '(I,V)
        Dim JJ As Double '(J,U)
        Dim I, J As Double            'Interim Value
        Dim RI, RJ As Double                'Interim Value
        Dim RAYI, RAYJ As Double
        Dim RLY, RLX As Double
        Dim RL0Y, RL0X As Double
        Dim YU0x, XU0x As Double
        Dim EndAngleStep As Double
        Dim RDELYU0 As Double
        Dim IUSER As Double          'Interim Value ENPD
        Dim DUM(104, 12) As Object
        Dim IROW As Short, ICOL As Short                     'Interim Value
        Dim MODE As Short
        Dim ITYPE As Short
        Dim YA, DSA As Double
        Dim IREV As Short
        Dim ITOT As Short
        Dim ISTOP2 As Short
        Dim ER As Short
        Dim [ERROR] As Short

        Dim RxInterFace As Short
        Dim JJCEN, DJJ, JJSIN As Double
        Dim IIMEMO As Double
        Dim ICODE As Short
        Dim EntPupilMemo As Double '!!!M34.+++

        ' Any runtime error jumps to L2, which still restores RayInterFace and EntPupil.
        On Error GoTo L2  '!!!V00 20120911

        Dim PAI As Double = 3.14159265358979
        RayInterFace = tempRayInterFace '!!!M47 2010.03.18 
        ' RayInterFace is -1 outside the traces. It is 1 during the chief trace and 0 during the
        ' fan.
        RayInterFace = -1

        ' EntPupil is saved here and written back at the end, so any change made to it during the
        ' traces does not outlast this call.
        EntPupilMemo = EntPupil  '!!!M34.+++

        ' Object points with zero requested rays are skipped entirely.
        For IRAYDW = 1 To DrawObjNbrV
            If DrawRaysNbrV(IRAYDW) > 0 Then

                MODE = 1
                RayObjYtemp = DrawObjYV(IRAYDW)
                RayObjXtemp = DrawObjXV(IRAYDW)

                Dim ISTRT, ISTOP As Short         'Interim Value

                'WIDE
                If RayAiming = 1 And Abs(Th(0)) >= 1.0E+08 Then
                    ' In the wide-angle case the field is treated as an angle, FANG times the
                    ' relative field.
                    IUSER = FANG * DrawObjYV(IRAYDW)
                    If Abs(IUSER) >= 90.0# Then
                        If Language = "ENG" Then
                            MsgBox("Field Angle must be less than 90Deg.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                        Else
                            MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                        End If
                        ' This leaves the whole drawing, not just this object point.
                        GoTo L2
                    End If
                    ' The field angle is converted to a tangent ratio. For FANG = 30 and a
                    ' relative field of 0.5, the angle is 15 degrees, so tan 15 / tan 30 = 0.268 /
                    ' 0.577, which is about 0.464.
                    IUSER = Tan(IUSER * PAI / 180) / Tan(FANG * PAI / 180)
                    RayObjYtemp = IUSER
                    RayObjXtemp = 0.0#
                    'END
                End If

                'Set Ray Trace Parameters
                'Set Initial Position (X=0)
                II = SCY0 * DrawObjYV(IRAYDW)
                IIMEMO = SCY0 * DrawObjXV(IRAYDW)
                JJ = 0.0#
                I = 0.0#
                J = 0.0#

                If RayAiming = 1 Then
                    RAYI = I * Clap(ASTOP)
                    RAYJ = J * Clap(ASTOP)
                    ' The fan's end values are the relative limits DrawRefVL and DrawRefVU scaled
                    ' by the aperture of surface ASTOP.
                    RL0Y = DrawRefVL(IRAYDW) * Clap(ASTOP)
                    RL0X = DrawRefVU(IRAYDW) * Clap(ASTOP)
                Else
                    'Set Ray Trace Parameters
                    If IncidentTelecen = 1 And ASTOP = 0 Then
                        ' For telecentric input with ASTOP = 0, RI and RJ take the object heights
                        ' instead of pupil coordinates.
                        RI = II
                        RJ = IIMEMO
                        RL0Y = DrawRefVL(IRAYDW) * SAY1
                        RL0X = DrawRefVU(IRAYDW) * SAY1
                    ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
                        RI = I * SAY0
                        RJ = J * SAY0
                        RL0Y = DrawRefVL(IRAYDW) * SAY0
                        RL0X = DrawRefVU(IRAYDW) * SAY0
                    Else
                        If ASTOP = 0 Then
                            RI = I * SAY1
                            RJ = J * SAY1
                            RL0Y = DrawRefVL(IRAYDW) * SAY1
                            RL0X = DrawRefVU(IRAYDW) * SAY1
                        Else
                            RI = I * SAY0
                            RJ = J * SAY0
                            RL0Y = DrawRefVL(IRAYDW) * SAY0
                            RL0X = DrawRefVU(IRAYDW) * SAY0
                        End If
                    End If
                End If


                'Set Ray Trace Modes
                RxInterFace = RayInterFace
                ' The chief trace runs with RayInterFace = 1 and Nstop set to the stop surface.
                ' MODE becomes 1 only when a real stop surface (ASTOP at least 1) is set.
                RayInterFace = 1
                DEFINI.Nstop = ASTOP  '!!!V00 20120911
                ISTRT = 1
                ISTOP = 1
                ICENT = 1
                MODE = 0
                If ASTOP >= 1 Then MODE = 1
                ITYPE = 0
                YA = 0.0#
                DSA = 0.0#
                IREV = 1

                '!!!M07 2006.3.13
                'Change Draw Ray Error Return Code
                ChiefErrMessageDispFlag = 1
                ' ChiefErrMessageDispFlag is raised only around this call. The outcome is read
                ' from ChiefRayError just below.
                ChiefTrace(II, IIMEMO, JJ, ISTRT, YA, DSA, ITYPE)  '!!!M53 2010.10.04 
                IREV = 0
                ChiefErrMessageDispFlag = 0
                '!!!M07 2006.3.13

                If ChiefRayError = 0 Then

                    ' The snapshot covers rows 0 to Msurf and all 13 columns. It is copied back
                    ' after the fan, or on a plot failure, so DataMemory ends as it was before the
                    ' fan.
                    Dim MEMO(104, 12) As Object         'Surface Data Array

                    'Copy Surface Data
                    For ICOL = 0 To Msurf
                        For IROW = 0 To 12
                            MEMO(ICOL, IROW) = DataMemory(ICOL, IROW)
                        Next
                    Next

                    'Fixed Angle
                    If RayAiming = 1 Then
                        'WIDE
                        'END

                        '!!!M07 2007.02.27 under
                    ElseIf AplanaticAiming = 1 And ObjNA > 0.1 Then

                        ' AplanaticRef fills the direction cosines at the centre and at the upper
                        ' and lower limits. YU0x and XU0x become the fan's start and end cosines.
                        AplanaticRef(II, IIMEMO, JJ, YcosUp, YcosLo, XcosUp, XcosLo, YcosCen, XcosCen, Ycos0X)

                        YU0x = YcosCen + DrawRefVL(IRAYDW) * (YcosCen - YcosLo)
                        XU0x = YcosCen + DrawRefVU(IRAYDW) * (YcosUp - YcosCen)

                        '!!!M07 2007.02.27 under
                    End If
                    '!!!M07 2006.3.13

                    RxInterFace = RayInterFace
                    RayInterFace = 0

                    MODE = 1
                    ITOT = 1
                    ISTOP = 1

                    If RayAiming = 1 Then
                        'WIDE
                        EndAngleStep = RL0X - RL0Y
                        ' With 5 rays from -1 to +1 (times the scale), the step is 2 / 4 = 0.5,
                        ' which gives -1, -0.5, 0, 0.5, 1. With a single ray the step is the full
                        ' span, but only RL0Y is traced.
                        If DrawRaysNbrV(IRAYDW) > 1.0# Then EndAngleStep = (RL0X - RL0Y) / (DrawRaysNbrV(IRAYDW) - 1)
                        'END
                    Else
                        If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                            EndAngleStep = RL0X - RL0Y
                            If DrawRaysNbrV(IRAYDW) > 1.0# Then EndAngleStep = (RL0X - RL0Y) / (DrawRaysNbrV(IRAYDW) - 1)
                        Else
                            '!!!M07 2007.02.27 under
                            DJJ = XU0x - YU0x
                            ' DJJ divides the cosine range the same way. JJCEN starts at YU0x and
                            ' is incremented before each new height is computed.
                            If DrawRaysNbrV(IRAYDW) > 1.0# Then DJJ = (XU0x - YU0x) / (DrawRaysNbrV(IRAYDW) - 1)
                            '!!!M07 2007.02.27 under
                        End If
                    End If

                    'Trace Reverse Ray
                    RLY = RL0Y
                    RLX = 0.0#
                    JJCEN = YU0x
                    JJSIN = 0.0#
                    If IncidentTelecen = 1 Then RLY = RLY

                    'WIDE
                    For ER = 1 To DrawRaysNbrV(IRAYDW)
                        If RayAiming = 1 Then    '!!!M63 2013.1.29
                            ISTOP2 = 0
                            RAYI = RLY
                            RAYJ = RLX
                            If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
                                ' RayStop aims the ray at pupil point (RAYI, RAYJ). RI and RJ are
                                ' the resulting plane position minus the chief-ray plane position.
                                RayStop(ITOT, II, IIMEMO, JJ, RAYI, RAYJ, ISTOP2, [ERROR])
                                RI = PlaneYe - PlaneYeCt
                                RJ = PlaneXe - PlaneXeCt
                            Else
                                RayStopEP(RAYI, RAYJ, RI, RJ, ISTOP2)
                            End If
                        End If

                        'END

                        '!!!M07 2007.02.27 under
                        If RayAiming = 1 And RayAimingEasy = 0 Then
                            'Normal Telecentric Ray Trace
                            If ISTOP2 = 0 Then
                                ' When RayStop sets ISTOP2 nonzero, TSKEW is skipped for this ray,
                                ' but PlotSingleRay1 below still runs.
                                TSKEW(ITOT, MODE, II, IIMEMO, JJ, RI, RJ, ISTOP, [ERROR])   '!!!M07 2007.02.27
                            End If
                        ElseIf RayAiming = 1 And RayAimingEasy <> 0 Then
                            TSKEW(ITOT, MODE, II, IIMEMO, JJ, RI, RJ, ISTOP, [ERROR])
                        Else
                            'Normal Telecentric Ray Trace
                            TSKEW(ITOT, MODE, II, IIMEMO, JJ, RLY, RLX, ISTOP, [ERROR])   '!!!M07 2007.02.27
                        End If
                        '!!!M07 2007.02.27 under

                        PlotSingleRay1(IRAYDW, 0, ICODE)
                        ' A nonzero plot code restores the surface table and abandons all
                        ' remaining object points.
                        If ICODE <> 0 Then
                            For ICOL = 0 To Msurf
                                For IROW = 0 To 12
                                    DataMemory(ICOL, IROW) = MEMO(ICOL, IROW)
                                Next
                            Next ICOL
                            GoTo L2
                        End If

                        If RayAiming = 1 Then
                            'WIDE
                            RLY += EndAngleStep
                            'END
                        Else
                            If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                                RLY += EndAngleStep
                            Else
                                '!!!M07 2007.02.27 under
                                JJCEN += DJJ
                                JJSIN = XcosCen
                                ' This is the third direction cosine, recovered from the other
                                ' two. With JJCEN = 0.3 and JJSIN = 0.4, it is sqrt(1 - 0.25),
                                ' about 0.866.
                                RDELYU0 = Sqrt(1.0# - (JJSIN ^ 2 + JJCEN ^ 2))
                                ' The sign follows the sign of Th(0) + EntPupil, so the offset
                                ' below always carries the sign of JJCEN. For example, with a
                                ' distance of 100, 100 × 0.3 / 0.866 is about 34.64, and that is
                                ' added to II.
                                If Th(0) + EntPupil < 0.0# Then RDELYU0 = -RDELYU0

                                'WIDE			    
                                RLY = (Th(0) + EntPupil) * JJCEN / RDELYU0 + II  '!!!M2.0.3*	'!!!M37.+++
                                RLX = 0.0#
                                'END

                                '!!!M07 2007.02.27 under
                            End If
                        End If

                    Next ER

                    'Trace Chief Ray
                    If RayAiming = 1 And (RayAimingEasy = 0 Or RayAimingEasy = 1) Then
                        ' The chief ray is re-aimed at pupil coordinates (0, 0), leaving RI and RJ
                        ' for that ray.
                        RayStop(ITOT, II, IIMEMO, JJ, 0.0#, 0.0#, ISTOP2, [ERROR])
                        RI = PlaneYe - PlaneYeCt
                        RJ = PlaneXe - PlaneXeCt
                    End If
                    IERRAY(1) = 0
                    IERRAY(2) = 0

                    'Restore Surface Data
                    For ICOL = 0 To Msurf
                        ' This restore runs after every completed fan, whatever TSKEW or RayStop
                        ' changed.
                        For IROW = 0 To 12
                            DataMemory(ICOL, IROW) = MEMO(ICOL, IROW)
                        Next
                    Next ICOL

                    ' Only when ChiefRayPlotFlag is 1 is the chief ray plotted, with mode 1.
                    ' Otherwise ICODE keeps the last fan value, which is zero at this point.
                    If ChiefRayPlotFlag = 1 Then
                        PlotSingleRay1(IRAYDW, 1, ICODE)
                    End If

                    If ICODE <> 0 Then
                        GoTo L2
                    End If
                End If

L0:             'Chief Ray Error
                ' RayInterFace is returned to the value recorded before the fan, before the next
                ' object point.
                RayInterFace = RxInterFace '!!!M47 2010.03.18
            End If
        Next IRAYDW
        RayInterFace = tempRayInterFace '!!!M47 2010.03.18 
' Normal completion, the field-angle check, a plot failure and runtime errors all arrive here.
L2:     'Draw Error
        RayInterFace = tempRayInterFace '!!!M47 2010.03.18 

        ' EntPupil is restored on every path out of the routine.
        EntPupil = EntPupilMemo  '!!!M34.+++

    End Sub
#End Region

End Class
#End Region
