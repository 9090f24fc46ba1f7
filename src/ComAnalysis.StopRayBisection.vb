Option Strict Off
Option Explicit On
Partial Module ComAnalysis

    'The modules used here are to be shared by both the analysis and design parts of the program.

    ''' <summary>
    ''' Finds by bisection the largest pupil X (FX1U) at fixed pupil Y that still traces through the
    ''' stop. It then projects that rim ray onto the surface-1 plane and the entrance-pupil plane.
    ''' IRTN is set to 1 only on the failure exits; on success it keeps the caller's value.
    ''' </summary>
    Public Sub RAYsagittal(ByRef IW, ByRef FY, ByRef FX, ByRef FZ, ByRef FX1U, ByRef FX1L, ByRef FY1, ByRef IRTN, ByRef PrinFlag)

        'This subroutine propagates an YZ-plane trace
        'from its object point to its stop Y coordinate.

        Dim IterCnt As Short
        Dim i1, J1, K1, NormOption As Short
        Dim DELTA, RSQ, r As Double
        Dim X(2), Y, Iter, ClapStop, Sag As Double
        Dim IFLAG As Short
        'Define local variable
        Dim PmlFlag As Short

        'PmlFlag is the principle ray flag:
        '0: to start the ray trace
        '1: the principle ray has been traced
        '2: the marginal rays have been traced but NOT the principle
        PmlFlag = CShort(PrinFlag)

        'define starting value
        Y = FY1
        i1 = 1
        REFSES = Clap(1)
        CENINC = 0.2
        CENINC = REFSES * 0.01

        For J1 = 1 To 1

            '---'
            '   FIND Y-coordinate of the lower and upper marginal rays
            '---'
            If J1 = 1 Then
                X(1) = REFSES
                X(2) = REFSES
                Iter = REFSES
                DELTA = -System.Math.Abs(CENINC)
            Else
                X(1) = -REFSES
                X(2) = -REFSES
                Iter = -REFSES
                DELTA = System.Math.Abs(CENINC)
            End If

            ' Step Iter inward from REFSES by 1% of REFSES per trace until one ray passes. At most
            ' NCENT traces are made before giving up.
            For K1 = 1 To NCENT
                IterCnt = 0
                ClapStop = Clap(ASTOP)

                TSKEWstop(IW, i1, FY, FX, FZ, Y, Iter, IterCnt, ClapStop, PmlFlag)

                If IERRAY(1) = 0 Then GoTo L_11115

                ' X(1) and X(2) both hold the last failing value, so the bracket is valid when the
                ' first passing ray is found.
                X(1) = Iter
                X(2) = Iter
                Iter = Iter + DELTA
            Next K1

            IRTN = 1
            Exit Sub

L_11115:
            ' The bisection has its own budget of NCENT traces, whatever the scan used.
            For K1 = 1 To NCENT
                '---'
                'Find the y value of the marginal rays
                '---'
                If IERRAY(1) = 0 Then
                    ' X(1) is the failing bound and X(2) the passing bound. Convergence is
                    ' declared when a passing value moves less than CENEPS from the previous
                    ' passing one.
                    If System.Math.Abs(Iter - X(2)) < CENEPS Then
                        GoTo L_11300
                    Else
                        X(2) = Iter
                    End If
                Else
                    X(1) = Iter
                End If

                Iter = (X(1) + X(2)) / 2

                IterCnt = 0
                ClapStop = Clap(ASTOP)

                TSKEWstop(IW, i1, FY, FX, FZ, Y, Iter, IterCnt, ClapStop, PmlFlag)

            Next K1

            IRTN = 1
            Exit Sub

L_11300:
            '---'
            'Find the x value of the marginal rays
            '---'
            If J1 = 1 Then
                FX1U = Iter
                ' The last trace was made with the converged Iter, so Ray still holds that ray's X
                ' at the stop.
                RimXUstp = Ray(ASTOP, 2)
            ElseIf J1 = 2 Then
                FX1L = Iter
            Else
            End If

        Next J1

        SAGZ(1, Y, FX1U, Sag, IFLAG)

        ' Similar triangles from the object point to the surface-1 intercept at depth Th(0) + Sag,
        ' evaluated at Th(0). For example, FY = 10, Y = 2, Th(0) = 100 and Sag = 0.5 give (2 - 10)
        ' * 100 / 100.5 + 10 = 2.040.
        PlaneY1Up = ((Y - FY) * Th(0)) / (Th(0) + Sag) + FY
        PlaneX1Up = ((FX1U - FX) * Th(0)) / (Th(0) + Sag) + FX
        PlaneZ1Up = 0.0#

        SAGZ(1, Y, FX1U, Sag, IFLAG)

        '-------'
        'The following segments calculates the ray-entrance-pupil piercing points for all
        'four marginal S-rays.
        '-------'

        If System.Math.Abs(Th(0)) < 100000000.0# Then


            ' The same line is evaluated at Th(0) + EntPupil.
            PlaneYeRm = ((Y - FY) * (Th(0) + EntPupil)) / (Th(0) + Sag) + FY
            PlaneXeRm = ((FX1U - FX) * (Th(0) + EntPupil)) / (Th(0) + Sag) + FX
            PlaneZeRm = 0.0#

        ElseIf System.Math.Abs(Th(0)) >= 100000000.0# Then
            ' At 1e8 or more the similar-triangle ratio no longer applies. The ray slope is taken
            ' from the field angle FANG in degrees instead, so FANG = 10 gives tan(0.1745) =
            ' 0.1763.
            pai = PAIU


            '----'
            'For the upper ray
            '----'
            CoefYa = RayObjYtemp * System.Math.Tan((pai * FANG) / 180)

            CoefYb = -Y - (CoefYa * Sag)
            PlaneYeRm = (CoefYa * (EntPupil - Sag)) + Y


            '----'
            'For the lower ray
            '----'
            CoefXa = RayObjXtemp * System.Math.Tan((pai * FANG) / 180)

            CoefXb = -FX1U - (CoefXa * Sag)
            PlaneXeRm = (CoefXa * (EntPupil - Sag)) + FX1U

            PlaneZeRm = 0.0#

        End If

        'End of RayTrace

    End Sub

    ''' <summary>
    ''' Finds the pupil coordinates (Chief in Y, Shu_ in X) whose ray meets the stop at (Ystp,
    ''' Xstp). It then projects that ray onto the surface-1 plane and the entrance-pupil plane. IRTN
    ''' is 0 on success and -1 when the target is rejected.
    ''' </summary>
    Public Sub RayStopXtoY(ByRef IW As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Ystp As Double, ByRef Xstp As Double, ByRef IRTN As Object, ByRef PrinFlag As Object)

        'This subroutine propagates a series of meridional rays
        'from its object point to its stop,given the Y coordinate of its ray-intercept
        'on the stop surface.

        Dim Iter As Double
        Dim U1, Ypup, Ymar, Xmar As Double
        Dim AUY(2) As Double
        Dim Jini, K, NormOption As Short
        Dim RefSemi, Chief, Shu_, Sag As Double
        Dim Xdel, XT1, XT2 As Double
        Dim dely, YT1, YT2 As Double
        Dim IFLAG As Short
        Dim PmlFlag As Short


        '-----'
        'Begin of RayTrace for the Yz-Plane
        '-----'
        IERRAY(1) = 0
        IERRAY(2) = 0

        PmlFlag = CShort(PrinFlag)

        'Redefine starting values
        Jini = 0
        RefSemi = Clap(1)
        CENINC = 0.2
        Dim Ioc, Joc As Short

        Joc = 0
        Ioc = 0

        IRTN = 0

        'First, find the Y coordinate of the Yz-plane chief ray at the stop
        K = 0
        ' Iter holds the stop clear aperture here and is used as the radius limit for the target.
        Iter = Clap(ASTOP)
        RefSemi = Clap(1)

        'Next, launch the upper and lower marginal rays (if not paraxial choice.)

        'Find the R for the upper and lower marginal rays at the stop
        Ypup = Math.Sqrt(Ystp ^ 2 + Xstp ^ 2)

        '---'
        'Calculate Chief and Shu_
        '---'

        If Math.Abs(Ystp) < 0.001 And Math.Abs(Xstp) < 0.001 Then
            ' Targets within 0.001 of the centre or of a stored rim point reuse the pupil
            ' coordinates stored for that point. They need no bisection.
            Chief = Chief1
            Shu_ = 0.0#

        ElseIf Math.Abs(Ystp - RimYUstp) < 0.001 And Math.Abs(Xstp) < 0.001 Then
            Chief = RimYU1
            Shu_ = 0.0#

        ElseIf Math.Abs(Ystp - RimYLstp) < 0.001 And Math.Abs(Xstp) < 0.001 Then
            Chief = RimYL1
            Shu_ = 0.0#

        ElseIf Math.Abs(Xstp - RimXUstp) < 0.001 And Math.Abs(Ystp) < 0.001 Then
            Chief = Chief1
            Shu_ = RimXU1

        ElseIf Math.Abs(Xstp + RimXUstp) < 0.001 And Math.Abs(Ystp) < 0.001 Then

            ' The -X rim reuses the +X pupil value mirrored, so the system is taken as symmetric
            ' about the YZ plane.
            Chief = Chief1
            Shu_ = -RimXU1

        Else

            ' Targets outside the stop radius, or outside the box spanned by the rim stop points,
            ' are rejected before any trace.
            If Ypup > Iter Then
                IRTN = -1
                IERRAY(1) = 11
                IERRAY(2) = 1
                Exit Sub
            End If

            If Ystp > RimYUstp Or Ystp < RimYLstp Or Xstp > RimXUstp Or Xstp < -RimXUstp Then
                IRTN = -1
                IERRAY(1) = 11
                IERRAY(2) = 1
                Exit Sub
            End If

            If Math.Abs(Xstp - RimXUstp) < 0.001 Then
                Shu_ = RimXU1
            ElseIf Math.Abs(Xstp) < 0.001 Then
                Shu_ = 0.0#
            ElseIf Math.Abs(Xstp + RimXUstp) < 0.001 Then
                Shu_ = -RimXU1
            Else
                '---'
                If 0.0# < Xstp And Xstp < RimXUstp Then
                    ' Xdel gives the side of the target toward the rim. A trace whose X error has
                    ' the same sign overshoots and replaces the rim-side bound XT1.
                    Xdel = RimXUstp - Xstp
                    XT1 = RimXU1
                    XT2 = 0.0#
                ElseIf -RimXUstp < Xstp And Xstp < 0.0# Then
                    Xdel = -RimXUstp - Xstp
                    XT1 = -RimXU1
                    XT2 = 0.0#
                Else
                End If
                '---'
                Chief = Chief1
                ' X is bisected with Chief held at Chief1. Y is bisected afterwards with this Shu_
                ' fixed, and X is not solved again.
                For Ioc = 1 To NCENT
                    Shu_ = (XT1 + XT2) / 2

                    Ypup = Math.Sqrt(Chief ^ 2 + Shu_ ^ 2)

                    TSKEWstop(IW, Jini, FY, FX, FZ, Chief, Shu_, K, Iter, PmlFlag)

                    Xmar = Ray(ASTOP, 2) - Xstp


                    '----'
                    'Find the x-value of the marginal ray
                    '----'
                    If System.Math.Abs(Xmar) < CENEPS Then
                        Exit For
                    Else
                        If Xmar * Xdel > 0.0# Then
                            XT1 = Shu_
                        Else
                            XT2 = Shu_
                        End If
                    End If

                Next Ioc
            End If

            'Find Y of the Upper and lower marginal rays
            If Math.Abs(Ystp - RimYUstp) < 0.001 Then
                Chief = RimYU1
            ElseIf Math.Abs(Ystp) < 0.001 Then
                Chief = Chief1
            ElseIf Math.Abs(Ystp - RimYLstp) < 0.001 Then
                Chief = RimYL1
            Else
                '---'
                If 0.0# < Ystp And Ystp < RimYUstp Then
                    ' dely is negative on the lower side, so the same sign test in the loop also
                    ' works for the lower bracket.
                    dely = RimYUstp - Ystp
                    YT1 = RimYU1
                    YT2 = Chief1
                ElseIf RimYLstp < Ystp And Ystp < 0.0# Then
                    dely = RimYLstp - Ystp
                    YT1 = RimYL1
                    YT2 = Chief1
                Else
                End If
                '---'
                For Joc = 1 To NCENT
                    Chief = (YT1 + YT2) / 2
                    Shu_ = Shu_

                    TSKEWstop(IW, Jini, FY, FX, FZ, Chief, Shu_, K, Iter, PmlFlag)

                    Ymar = Ray(ASTOP, 1) - Ystp

                    If Math.Abs(Ymar) < CENEPS Then
                        ' Ray already holds this converged trace, so the final trace below is
                        ' skipped.
                        GoTo GoodFind
                    Else
                        If Ymar * dely > 0.0# Then
                            YT1 = Chief
                        Else
                            YT2 = Chief
                        End If
                    End If

                Next Joc
            End If

        End If

        ' Reached after a shortcut or when a bisection used all NCENT steps. The ray is retraced
        ' so that Ray matches the final Chief and Shu_, and no error is flagged for
        ' non-convergence.
        TSKEWstop(IW, Jini, FY, FX, FZ, Chief, Shu_, K, Iter, PmlFlag)

GoodFind:
        'End iterations
        'Next find the ray-intercept points of the Principal
        'rays(u,l,c,)

        SAGZ(1, Chief, Shu_, Sag, IFLAG)

        'combine the value of the cosine with th(0) in calculating the y-coordinate,
        '--- 'then calculate the x-coordinate of the chief ray.
        PlaneY1 = ((Chief - FY) * Th(0)) / (Th(0) + Sag) + FY
        ' Same projection as in RAYsagittal, using the found pupil coordinates.
        PlaneX1 = ((Shu_ - FX) * Th(0)) / (Th(0) + Sag) + FX
        PlaneZ1 = 0.0#

        '-------'
        'The following segments calculates the ray-entrance-pupil piercing points for all
        'four marginal S-rays.
        '-------'

        If System.Math.Abs(Th(0)) < 100000000.0# Then


            PlaneYe = ((Chief - FY) * (Th(0) + EntPupil)) / (Th(0) + Sag) + FY
            PlaneXe = ((Shu_ - FX) * (Th(0) + EntPupil)) / (Th(0) + Sag) + FX
            PlaneZe = 0.0#

        ElseIf System.Math.Abs(Th(0)) >= 100000000.0# Then
            pai = PAIU


            '----'
            'For the upper ray
            '----'
            CoefYa = RayObjYtemp * System.Math.Tan((pai * FANG) / 180)

            CoefYb = -Chief - (CoefYa * Sag)
            PlaneYe = (CoefYa * (EntPupil - Sag)) + Chief


            '----'
            'For the lower ray
            '----'
            CoefXa = RayObjXtemp * System.Math.Tan((pai * FANG) / 180)

            CoefXb = -Shu_ - (CoefXa * Sag)
            PlaneXe = (CoefXa * (EntPupil - Sag)) + Shu_

            PlaneZe = 0.0#
        End If

    End Sub


    ''' <summary>
    ''' Solves Chief and Shu_ together by bisecting both each step, for at most 50 steps. The
    ''' shortcut tolerance here is 1e-6, not 0.001.
    ''' </summary>
    Public Sub RayStopSimulOld(ByRef IW As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Ystp As Double, ByRef Xstp As Double, ByRef IRTN As Object, ByRef PrinFlag As Object)

        'This subroutine propagates a series of meridional rays
        'from its object point to its stop,given the Y coordinate of its ray-intercept
        'on the stop surface.

        Dim Iter As Double
        Dim U1, Ypup, Ymar, Xmar As Double
        Dim AUY(2) As Double
        Dim Jini, K, I As Short
        Dim RefSemi, Chief, Shu_, Sag As Double
        Dim IFLAG As Short
        Dim maxx, MAXY As Double
        Dim PmlFlag As Short
        Dim LikeSimul As Double
        '        -------
        'Set an LikeSimul ray-trace error tolerence. If the aiming errors for the stop
        'surface coordinates are less than the LikeSimul tolerances in both the Y- and Z-directions,
        'the LikeSimul ray is supposed to be successfully traced.

        LikeSimul = 0.0001
        ' X is accepted within maxx (1e-5) and Y within LikeSimul (1e-4).
        maxx = 0.00001
        IERRAY(1) = 0
        IERRAY(2) = 0

        PmlFlag = CShort(PrinFlag)
        Jini = 0

        'Redefine starting values
        RefSemi = Clap(1)
        CENINC = 0.2
        Dim Ioc, Joc As Short
        Joc = 0
        Ioc = 0
        I = 0
        IRTN = 0

        'First, find the Y coordinate of the Yz-plane chief ray at the stop

        K = 0
        Iter = Clap(ASTOP)
        RefSemi = Clap(1)

        'Next, launch the upper and lower marginal rays (if not paraxial choice.)

        'Find the R for the upper and lower marginal rays at the stop
        Ypup = Math.Sqrt(Ystp ^ 2 + Xstp ^ 2)

        '---'
        'Calculate Chief and Shu_
        '---'
        If Math.Abs(Ystp) < 0.000001 And Math.Abs(Xstp) < 0.000001 Then
            Chief = Chief1
            Shu_ = 0.0#

        ElseIf Math.Abs(Ystp - RimYUstp) < 0.000001 And Math.Abs(Xstp) < 0.000001 Then
            Chief = RimYU1
            Shu_ = 0.0#

        ElseIf Math.Abs(Ystp - RimYLstp) < 0.000001 And Math.Abs(Xstp) < 0.000001 Then
            Chief = RimYL1
            Shu_ = 0.0#

        ElseIf Math.Abs(Xstp - RimXUstp) < 0.000001 And Math.Abs(Ystp) < 0.000001 Then
            Chief = Chief1
            Shu_ = RimXU1

        ElseIf Math.Abs(Xstp + RimXUstp) < 0.000001 And Math.Abs(Ystp) < 0.000001 Then

            Chief = Chief1
            Shu_ = -RimXU1

        Else


            If Ypup > Iter Then
                IRTN = -1
                IERRAY(1) = 11
                IERRAY(2) = 1
                Exit Sub
            End If

            If Ystp > RimYUstp Or Ystp < RimYLstp Or Xstp > RimXUstp Or Xstp < -RimXUstp Then
                IRTN = -1
                IERRAY(1) = 11
                IERRAY(2) = 1
                Exit Sub
            End If

            '---'
            Dim DELx, DELy, T1, T2, X1, X2 As Double
            '---'

            If Math.Abs(Ystp - RimYUstp) < 0.000001 Then
                DELy = RimYUstp - Ystp
                T1 = RimYU1
                T2 = RimYU1
            ElseIf Math.Abs(Ystp) < 0.000001 Then
                DELy = RimYUstp - Ystp
                T1 = Chief1
                T2 = Chief1
            ElseIf Math.Abs(Ystp - RimYLstp) < 0.000001 Then
                DELy = RimYLstp - Ystp
                T1 = RimYL1
                T2 = RimYL1

            ElseIf RimYLstp < Ystp And Ystp < RimYUstp Then
                DELy = RimYUstp - Ystp
                T1 = RimYU1
                ' For interior targets the Y bracket spans the upper and lower rim pupil values,
                ' and DELy = RimYUstp - Ystp is positive.
                T2 = RimYL1

            End If

            '---'
            If Math.Abs(Xstp - RimXUstp) < 0.000001 Then
                DELx = RimXUstp - Xstp
                X1 = RimXU1
                ' Equal bounds fix that coordinate for every step, so only the other coordinate
                ' moves.
                X2 = RimXU1
            ElseIf Math.Abs(Xstp) < 0.000001 Then
                DELx = RimXUstp - Xstp
                X1 = 0.0#
                X2 = 0.0#
            ElseIf Math.Abs(Xstp + RimXUstp) < 0.000001 Then
                DELx = -RimXUstp - Xstp
                X1 = -RimXU1
                X2 = -RimXU1
            ElseIf -RimXUstp < Xstp And Xstp < RimXUstp Then
                DELx = RimXUstp - Xstp
                X1 = RimXU1
                X2 = -RimXU1
            Else
            End If

            '---'
            For I = 1 To 50
                ' Both midpoints are traced together, so each step halves both brackets at once.
                Chief = (T1 + T2) / 2
                Shu_ = (X1 + X2) / 2

                TSKEWstop(IW, Jini, FY, FX, FZ, Chief, Shu_, K, Iter, PmlFlag)

                If IERRAY(1) <> 0 Then


                    ' A failed trace ends the routine with IERRAY set, IRTN left at 0 and the
                    ' plane points not updated.
                    Exit Sub
                End If
                Ymar = Ray(ASTOP, 1) - Ystp
                Xmar = Ray(ASTOP, 2) - Xstp

                '----'
                'Find the y-value of the marginal ray
                '----'
                If System.Math.Abs(Ymar) <= LikeSimul And System.Math.Abs(Xmar) <= maxx Then GoTo AllDone
                ' Once one coordinate is within tolerance, only the other bracket is narrowed.
                If System.Math.Abs(Ymar) <= LikeSimul Then
                    If Xmar * DELx > 0.0# Then
                        X1 = Shu_
                        X2 = X2
                    Else
                        X1 = X1
                        X2 = Shu_


                    End If
                Else
                    If System.Math.Abs(Xmar) <= maxx Then
                        If Ymar * DELy > 0.0# Then
                            T1 = Chief
                            T2 = T2
                        Else
                            T1 = T1
                            T2 = Chief
                        End If
                    Else
                        If Ymar * DELy > 0.0# Then
                            T1 = Chief
                            T2 = T2
                        Else
                            T1 = T1
                            T2 = Chief
                        End If
                        If Xmar * DELx > 0.0# Then
                            X1 = Shu_
                            X2 = X2
                        Else
                            X1 = X1
                            X2 = Shu_
                        End If

                    End If

                End If

            Next I

        End If
        ' Reached after a shortcut or 50 unconverged steps. The last midpoint is retraced without
        ' an error flag.
        TSKEWstop(IW, Jini, FY, FX, FZ, Chief, Shu_, K, Iter, PmlFlag)

AllDone:
        'End iterations
        'Next find the ray-intercept points of the Principal rays (u,l,c,)

        SAGZ(1, Chief, Shu_, Sag, IFLAG)

        'combine the value of the cosine with th(0) in calculating the y-coordinate,
        '--- 'then calculate the x-coordinate of the chief ray.
        PlaneY1 = ((Chief - FY) * Th(0)) / (Th(0) + Sag) + FY
        PlaneX1 = ((Shu_ - FX) * Th(0)) / (Th(0) + Sag) + FX
        PlaneZ1 = 0.0#

        '-------'
        'The following segments calculates the ray-entrance-pupil piercing points for all
        'four marginal S-rays.
        '-------'

        If System.Math.Abs(Th(0)) < 100000000.0# Then


            PlaneYe = ((Chief - FY) * (Th(0) + EntPupil)) / (Th(0) + Sag) + FY
            PlaneXe = ((Shu_ - FX) * (Th(0) + EntPupil)) / (Th(0) + Sag) + FX
            PlaneZe = 0.0#

        ElseIf System.Math.Abs(Th(0)) >= 100000000.0# Then
            pai = PAIU


            '----'
            'For the upper ray
            '----'
            CoefYa = RayObjYtemp * System.Math.Tan((pai * FANG) / 180)

            CoefYb = -Chief - (CoefYa * Sag)
            PlaneYe = (CoefYa * (EntPupil - Sag)) + Chief


            '----'
            'For the lower ray
            '----'
            CoefXa = RayObjXtemp * System.Math.Tan((pai * FANG) / 180)

            CoefXb = -Shu_ - (CoefXa * Sag)
            PlaneXe = (CoefXa * (EntPupil - Sag)) + Shu_

            PlaneZe = 0.0#
        End If

    End Sub

End Module
