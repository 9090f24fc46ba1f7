' Traces the chief ray for one field point and wavelength, returns its launch angles through Y1
' and X1, and fills shared results: distortion, reference-sphere distances and tangential and
' sagittal focus shifts. When a stop surface is set and incidence is not telecentric, RAYCENstop
' first iterates for the ray through the stop centre, RAYsagittal gives a sagittal rim value, and
' TSKEW traces with OPDcalFlag raised. Later steps read the Ray table, which each TSKEW call
' overwrites, so the order of the traces matters. Failures set ChiefRayError to 10 or 20 and may
' show a message.
Option Strict Off
Option Explicit On
Imports System.Math

Partial Module ComAnalysis

    '-------------------------------Life Time 2005/12/16

    Sub ChiefTrace(ByRef Y0 As Object, ByRef X0 As Object, ByRef Z0 As Object, ByRef NW As Object, ByRef Y1 As Object, ByRef X1 As Object, ByRef PrinFlag As Object)

        Dim ks, ksq As Short
        Dim KYT, KXT, KN, KSTOP As Short
        Dim XF, Y, X, Z, YF, XQ As Double
        Dim ThetaY, ThetaX As Double
        Dim WLP, XQ1, YP2, ThetaX1, TTX1, TY1, TX2, TY2, TY3, TY4, TX4 As Double
        Dim KDISP1 As Short
        Dim KST As Short
        Dim YFQS, XFQS As Double
        Dim THY, THX As Double
        Dim TFS2, SFS2 As Double
        Dim KW As Short
        Dim MsgErr As String

        Dim KL1 As Short

        ' Cleared first so callers can tell a clean run from the 10 or 20 set by the error exits.
        ChiefRayError = 0
        '-----------2005/09/30
        RayInterFace = 1

        KST = 0
        OPDcalFlag = 0
        ' PrinFlag decides whether error messages may show, and when it is zero the routine stops
        ' right after the distortion value.
        KDISP1 = PrinFlag

        Y = Y0
        X = X0
        Z = Z0
        KN = NW
        YF = Y1
        XF = X1

        If IncidentTelecen = 1 Then
            PlaneYeCt = Y0
            PlaneXeCt = X0
        End If

        ' When this branch is skipped, THY, THX, KXT and KYT keep their zero initial values, so Y1
        ' and X1 return 0.
        If Not (ASTOP >= 1 And IncidentTelecen = 0) Then GoTo Line130

Line100:
        YFQS = Y
        XFQS = 0.0#
        THX = 0.0#
        Call RAYCENstop(KN, YFQS, XFQS, Z, TY1, TY2, YF, KSTOP, KDISP1)
        If KSTOP <> 0 Then GoTo Line1010
        THY = YF

        ' These reads take values left in Ray by RAYCENstop, before the next TSKEW calls overwrite
        ' the table.
        ChiefEntM = Ray(0, 12)
        ChiefExitL = Ray(Msurf - 1, 10)
        ChiefExitK = Ray(Msurf - 1, 11)
        ChiefExitM = Ray(Msurf - 1, 12)

        Chief1 = YF
        RimYU1 = TY1
        RimYL1 = TY2

        Call RAYsagittal(KN, YFQS, XFQS, Z, ThetaY, ThetaX, YF, KSTOP, KDISP1)
        RimXU1 = ThetaY
        KXT = 0
        '------06/04/28
        KYT = 1
        ' The launch angles actually traced and returned come from PlaneYeCt and PlaneXeCt,
        ' replacing the YF value stored in THY above.
        THY = PlaneYeCt
        THX = PlaneXeCt
        OPDcalFlag = 1
        Call TSKEW(KN, KXT, Y, X, Z, THY, THX, KYT, KDISP1)
        OPDcalFlag = 0
        ks = IERRAY(1)
        ksq = IERRAY(2)

        ' A failed trace sets ChiefRayError; the message is shown only when display is enabled.
        If ks <> 0 Then GoTo Line1020
Line130:
        Y1 = THY
        X1 = THX

        Call TSKEW(KN, KXT, Y, X, Z, THY, THX, KYT, KDISP1)
        DIST = 0.0#
        WLP = PCY(Msurf) + DefocusZ * PUCY(Msurf - 1)


        ' Percent distortion against the paraxial height at the defocused image plane; e.g. WLP
        ' 10, Y0 5, PCY(0) 5 give ideal height 10, and a real height of 10.2 gives DIST 2. A zero
        ' Y0 leaves DIST at 0.
        If Y0 <> 0.0# Then DIST = (Ray(Msurf, 1) - (WLP * Y0) / PCY(0)) / ((WLP * Y0) / PCY(0)) * 100.0#
        If RayInterFace <> 1 Then GoTo Line135    '2005/09/30
        If KDISP1 = 0 Then GoTo Line135

        KL1 = 0
        ' Chief-ray landing point and slope tangents, kept as the base for the focus-shift
        ' differences below.
        XQ1 = Ray(Msurf, 1)
        YP2 = Ray(Msurf, 2)
        TTX1 = Tan(Ray(Msurf, 4) * PAIU / 180.0#)
        ThetaX1 = Tan(Ray(Msurf, 5) * PAIU / 180.0#)
        'start---------2008/11/21
        If tempRayInterFace = 11 Then
        ElseIf tempRayInterFace = 12 Then
        Else
            'end-----------2008/11/21

            SphereEX = 0.0#
            SphereLX = 0.0#
            SphereFX = 0.0#

            If IRefSphereImgPos = 0 Then
                If Y = 0.0# Then
                    ' On axis, the sphere radius is the last thickness less the exit-pupil
                    ' distance; below 0.01 it becomes 1000, negated when thickness and radius are
                    ' both negative.
                    SphereEX = Th(Msurf - 1) - ExtPupil
                    If Abs(SphereEX) < 0.01 Then
                        SphereEX = 1000.0#
                        If Th(Msurf - 1) < 0.0# And Rn(Msurf - 1, 1) < 0.0# Then SphereEX = -SphereEX
                    End If
                Else

                    KYT = 0
                    OPDcalFlag = 0
                    TFSSFS = 0
                    XQ = Y
                    ' Off axis, a retrace with KYT cleared gives the height and slope used for the
                    ' radius.
                    Call TSKEW(KN, KXT, XQ, X, Z, THY, THX, KYT, KDISP1)
                    TY3 = Ray(Msurf, 1)
                    TX2 = Tan(Ray(Msurf, 4) * PAIU / 180.0#)

                    ' A zero slope gives ±1000 by the sign of the last thickness; a zero radius
                    ' matches no line and leaves SphereFX at 0.
                    If TX2 = 0.0# Then
                        If Th(Msurf - 1) >= 0.0# And Rn(Msurf - 1, 1) > 0.0# Then SphereFX = 1000.0#
                        If Th(Msurf - 1) >= 0.0# And Rn(Msurf - 1, 1) < 0.0# Then SphereFX = 1000.0#
                        If Th(Msurf - 1) < 0.0# And Rn(Msurf - 1, 1) > 0.0# Then SphereFX = -1000.0#
                        If Th(Msurf - 1) < 0.0# And Rn(Msurf - 1, 1) < 0.0# Then SphereFX = -1000.0#
                    Else
                        ' Axial distance is height over slope, then lengthened to the hypotenuse
                        ' with its sign kept; e.g. TY3 3, TX2 0.1 give 30, then 30.15.
                        SphereEX = TY3 / TX2
                        If SphereEX > 0.0# Then
                            SphereEX = Sqrt(Pow(SphereEX, 2) + Pow(TY3, 2))

                        Else
                            SphereEX = -Sqrt(Pow(SphereEX, 2) + Pow(TY3, 2))
                        End If
                    End If
                End If


            ElseIf IRefSphereImgPos = 1 Then
                If Y = 0.0# Then
                    SphereLX = DataMemory(Msurf - 1, 6)
                    If Th(Msurf - 1) < 0.0# And Rn(Msurf - 1, 1) < 0.0# Then
                        SphereLX = -SphereLX
                    End If
                    ' A near-zero stored radius ends the routine here for evaluation modes 3, 51
                    ' and 61, with ImageOpdError 90 and no focus shifts computed.
                    If Abs(SphereLX) < 0.01 Then
                        If EvalInterFace = 3 Or EvalInterFace = 51 Or EvalInterFace = 61 Then
                            ImageOpdError = 90
                            Exit Sub
                        End If
                    End If

                Else
                    SphereLX = DataMemory(Msurf - 1, 6)
                    If Th(Msurf - 1) < 0.0# And Rn(Msurf - 1, 1) < 0.0# Then
                        SphereLX = -SphereLX
                    End If
                End If

            Else
                ' Both branches give the same ±1000 by the sign of the last thickness.
                If Y = 0.0# Then
                    If Th(Msurf - 1) >= 0.0# And Rn(Msurf - 1, 1) > 0.0# Then SphereFX = 1000.0#
                    If Th(Msurf - 1) >= 0.0# And Rn(Msurf - 1, 1) < 0.0# Then SphereFX = 1000.0#
                    If Th(Msurf - 1) < 0.0# And Rn(Msurf - 1, 1) > 0.0# Then SphereFX = -1000.0#
                    If Th(Msurf - 1) < 0.0# And Rn(Msurf - 1, 1) < 0.0# Then SphereFX = -1000.0#
                Else
                    If Th(Msurf - 1) >= 0.0# And Rn(Msurf - 1, 1) > 0.0# Then SphereFX = 1000.0#
                    If Th(Msurf - 1) >= 0.0# And Rn(Msurf - 1, 1) < 0.0# Then SphereFX = 1000.0#
                    If Th(Msurf - 1) < 0.0# And Rn(Msurf - 1, 1) > 0.0# Then SphereFX = -1000.0#
                    If Th(Msurf - 1) < 0.0# And Rn(Msurf - 1, 1) < 0.0# Then SphereFX = -1000.0#
                End If

            End If

        End If  'add----------2008//11/21


        '-------------2005/06/23
Line20:
        KYT = 0
        OPDcalFlag = 0
        TFSSFS = 0

        ' Tilting the launch angle by 1e-6 and dividing the height change by the slope change
        ' gives the distance where the two rays cross; e.g. Δy 0.002 and Δslope 0.01 give TFS
        ' -0.2. Equal slopes leave TFS at 0.
        Call TSKEW(KN, KXT, Y, X, Z, THY + 0.000001, THX, KYT, KDISP1)

        yIMG = Ray(Msurf, 1)
        TY4 = Tan(Ray(Msurf, 4) * PAIU / 180.0#)
        TFS = 0.0#

        If TY4 = TTX1 Then
        Else
            TFS = -(yIMG - XQ1) / (TY4 - TTX1)
        End If


        ' Same difference in x with the other angle tilted gives the sagittal shift.
        Call TSKEW(KN, KXT, Y, X, Z, THY, THX + 0.000001, KYT, KDISP1)
        xIMG = Ray(Msurf, 2)
        TX4 = Tan(Ray(Msurf, 5) * PAIU / 180.0#)
        SFS = 0.0#

        If TX4 = ThetaX1 Then
        Else
            SFS = -(xIMG - YP2) / (TX4 - ThetaX1)
        End If

        ' Restores the chief-ray image point overwritten by the two perturbed traces, and TFSSFS
        ' marks the shifts as valid.
        yIMG = XQ1
        xIMG = YP2
        TFSSFS = 1

        If EvalMode <> 1 Then GoTo Line80

        Dim TFS1, SFS1 As Double
        '------2005/09/07

        TFS1 = 0.0#
        ' Shifts under 0.01 leave the scaled reciprocal at 0, avoiding a huge value from a tiny
        ' divisor.
        If Abs(TFS) >= 0.01 Then TFS1 = -1000.0# / TFS

        SFS1 = 0.0#
        If Abs(SFS) >= 0.01 Then SFS1 = -1000.0# / SFS

        TFS1 = -TFS1
        SFS1 = -SFS1

        ' Each further wavelength is traced with PRAYT, and TFS2 and SFS2 take the scaled
        ' reciprocal of the shift minus the first-wavelength value.
        For KW = 2 To Nwave
            KYT = 0
            Call PRAYT(KN, KL1, KXT, Y, X, Z, THY, THX, KYT)
            If Abs(TFS) >= 0.01 Then
                TFS2 = -1000.0# / TFS + TFS1
            End If

            If Abs(SFS) >= 0.01 Then
                SFS2 = -1000.0# / SFS + SFS1
            End If

        Next


Line80:
Line135:
        Exit Sub

        '---------------------------------------05/12/12
Line1010:
        ks = 10
        ksq = 1
        ChiefRayError = 10
        ' The message is suppressed when display is turned off, during optimisation state 3, or
        ' when messages are being erased.
        If ChiefErrMessageDispFlag = 1 Then Exit Sub '2005/04/26
        If IoptimState = 3 Then Exit Sub
        If MsgEraceState = 1 Then Exit Sub      '2005/02/09
        If Language = "ENG" Then
            MsgErr = " Not comverged the iteration process to find the ray incident to the center of STOP surface.(Ctrace1)"
        Else
            MsgErr = "絞り面の中心を通る光線を探す逐次近似が収束しませんでした" & "(Ctrace1)"
        End If
        MsgBox(MsgErr, 0, AppName)
        Exit Sub

Line1020:
        ChiefRayError = 20
        ' Unlike the first exit, a zero PrinFlag also suppresses this message.
        If ChiefErrMessageDispFlag = 1 Or KDISP1 = 0 Then Exit Sub
        If IoptimState = 3 Then Exit Sub
        If MsgEraceState = 1 Then Exit Sub
        If Language = "ENG" Then
            MsgErr = " Not comverged the iteration process to find the ray incident to the center of STOP surface.(Ctrace2)"
        Else
            MsgErr = "絞り面の中心を通る光線を探す逐次近似が収束しませんでした" & "(Ctrace2)"
        End If
        MsgBox(MsgErr, 0, AppName)
    End Sub
End Module
