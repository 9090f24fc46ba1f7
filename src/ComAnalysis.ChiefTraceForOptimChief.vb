' Traces the chief ray for one object point and wavelength during optimization, returning its
' image-plane coordinates through Y1 and X1 and leaving distortion and focus-shift results in
' module variables. When a stop surface is set and the incident side is not telecentric, the ray
' aimed at the stop centre is found first, and rim rays are found from the same start values. A
' convergence failure sets ChiefRayError to 10 or 20 and leaves the routine early. A skew trace
' then fills the Ray table that the distortion and field-curvature steps read, and those steps
' depend on that order.
Option Strict Off
Option Explicit On

Partial Module ComAnalysis

    '-----------------------------------------------------------------------
    '     主光線追跡  NIG-TRAC3   (OptimChief用)
    '-----------------------------------------------------------------------
    '    Y0       :物体最大高          NW       :波長番号
    '    X0       :物体横座標値        PrinFlag :追跡結果印刷指示
    '                                     =1 : 行う
    '                                     =9 : 行わない
    '    Z0       :物体側媒質の屈折率
    '    Y1(Out)  :像面最大高値
    '    X1(Out)  :像面横座標値
    '-----------------------------------------------------------------------
    Public Sub ChiefTrace_forOptimChief( _
                    ByRef Y0 As Object, ByRef X0 As Object, ByRef Z0 As Object, _
                    ByRef NW As Object, ByRef Y1 As Object, ByRef X1 As Object, _
                    ByRef PrinFlag As Object)
        ' PAI converts the Ray table's angles from degrees to radians before Math.Tan is applied.
        Dim PAI As Double = PAIU
        Dim HS As Double, JS As Double
        Dim HH As Double, JJ As Double
        Dim KK1 As Short, KK2 As Short
        Dim MSG1 As String
        Dim RimYU As Double, RimYL As Double
        Dim RimXU As Double, RimXL As Double
        Dim KKC As Short
        Dim ChiefP As Double
        Dim NWP As Short
        Dim y As Double, x As Double, z As Double
        Dim Y2 As Double, X2 As Double
        Dim TEMP As Double, TESMP As Double
        Dim TEMPW As Double, TESMPW As Double
        Dim I As Short, II As Short
        Dim Yref As Double, EP As Short
        Dim Qref As Double
        Dim MRAY As Short, NRAY As Short
        Dim PYP As Double, PXP As Double
        Dim TANTH2 As Double, TANSI2 As Double
        Dim MMM As Short

        ' Both error state values are cleared on every call, so a failure from an earlier call
        ' does not carry over.
        ChiefRayError = 0

        RayInterFace = 1

        MRAY = 0
        '-----Add NANO.RAY.MRAY 1990/1/31
        OPDcalFlag = 0
        '------------------------------------------

        KKC = PrinFlag
        ' Working copies are taken from the ByRef arguments; only Y1 and X1 are written back
        ' later.
        y = Y0
        x = X0
        z = Z0
        NWP = NW
        Y2 = Y1
        X2 = X1

        '---- TRACING ----- MAXIMUM IMAGE HEIGHT OF CHIEF RAY ---

        If ASTOP >= 1 And IncidentTelecen = 0 Then

            '-----  RAE'S METHOD TO TRACE RAY WITH TARGET AT STOPSURF ----

            HS = y : JS = 0.0#
            JJ = 0.0#
            ' The call searches for the start height that puts the ray through the stop centre; a
            ' nonzero EP means the search did not converge.
            RAYCENstop(NWP, HS, JS, z, RimYU, RimYL, Y2, EP, KKC)
            If EP <> 0 Then
                KK1 = 10
                KK2 = 1
                ChiefRayError = 10
                ' Each empty branch is intentional: the message is suppressed when
                ' ChiefErrMessageDispFlag is 1 or the optimizer state calls for silence, but the
                ' routine still exits with ChiefRayError set.
                If ChiefErrMessageDispFlag = 1 Then
                ElseIf IoptimState = 3 Or MsgEraceState = 1 Then
                Else
                    If Language = "ENG" Then
                        MSG1 = " Not comverged the iteration process to find the ray incident to the center of STOP surface.(Ctrace1)"
                    Else
                        MSG1 = "絞り面の中心を通る光線を探す逐次近似が収束しませんでした(Ctrace1)"
                    End If
                    MsgBox(MSG1, MsgBoxStyle.OkOnly, AppName)
                End If
                Exit Sub
            End If

            HH = Y2
            ' These values are read from the Ray table right after the stop search, before later
            ' traces overwrite it.
            ChiefEntM = Ray(0, 12)
            ChiefExitL = Ray(Msurf - 1, 10)
            ChiefExitK = Ray(Msurf - 1, 11)
            ChiefExitM = Ray(Msurf - 1, 12)

            Chief1 = Y2
            '------   GET   Rim RAY INFORMATIONs  --------------

            RimYU1 = RimYU
            RimYL1 = RimYL

            ' Sagittal rim limits come from the same start height HS, so this call has to follow
            ' the stop search.
            Call RAYsagittal(NWP, HS, JS, z, RimXU, RimXL, Y2, EP, KKC)
            RimXU1 = RimXU

            '--------- SKEW TRACING ----------

            I = 0 : II = 1
            ' The skew trace is aimed at the stored plane centre coordinates, and the same HH and
            ' JJ are returned as Y1 and X1.
            HH = PlaneYeCt : JJ = PlaneXeCt

            OPDcalFlag = 0
            TSKEW_forOptim(NWP, I, y, x, z, HH, JJ, II, KKC)

            KK1 = IERRAY(1)
            KK2 = IERRAY(2)
            ' The message is only shown when KKC is nonzero. ChiefRayError is still set when the
            ' message is suppressed.
            If KK1 <> 0 Then
                ChiefRayError = 20
                If ChiefErrMessageDispFlag = 1 Or KKC = 0 Then
                ElseIf IoptimState = 3 Or MsgEraceState = 1 Then
                Else
                    If Language = "ENG" Then
                        MSG1 = " Not comverged the iteration process to find the ray incident to the center of STOP surface.(Ctrace2)"
                    Else
                        MSG1 = "絞り面の中心を通る光線を探す逐次近似が収束しませんでした(Ctrace2)"
                    End If
                    MsgBox(MSG1, MsgBoxStyle.OkOnly, AppName)
                End If
                Exit Sub
            End If
        End If

        Y1 = HH
        X1 = JJ

        ' This retrace refills the Ray table for the final HH and JJ, and the distortion formula
        ' below reads from it.
        TSKEW_forOptim(NWP, I, y, x, z, HH, JJ, II, KKC)

        '--------------------------------------------------------------
        DIST = 0.0#
        '歪曲収差の計算------------------------------------------------------------------
        ChiefP = PCY(Msurf) + DefocusZ * PUCY(Msurf - 1)
        ' Distortion is the percent deviation from the paraxial height scaled by Y0/PCY(0); for
        ' example, a real height of 10.2 against an ideal 10 gives 2. A zero Y0 is skipped to
        ' avoid dividing by zero.
        If Y0 <> 0.0# Then
            DIST = (Ray(Msurf, 1) - ChiefP * Y0 / PCY(0)) / (ChiefP * Y0 / PCY(0)) * 100
        End If

        '--- MARGINAL RAY TRACEING ---------

        '---------------------------------------------------------------------
        If RayInterFace <> 1 Then Exit Sub
        '---------------------------------------------------------------------


        If KKC = 0 Then Exit Sub

        NRAY = 0

        '    IMAGE HIGHT OF MARGINAL RAY
        Yref = Ray(Msurf, 1)
        Qref = Ray(Msurf, 2)

        ' These reference slopes are taken from the unperturbed trace and are needed as the
        ' baseline for both focus-shift quotients.
        PYP = Math.Tan(Ray(Msurf, 4) * PAI / 180)
        PXP = Math.Tan(Ray(Msurf, 5) * PAI / 180)
        II = 0

        '-------  Add NANO.RAY.IYC 1990/09/19  -----------------
        OPDcalFlag = 0
        '--------------------------------------------------------------
        TFSSFS = 0

        ' Raising the start height by 1e-6 and dividing the change in image height by the change
        ' in slope gives the tangential focus shift; equal slopes leave TFS at 0.
        TSKEW_forOptim(NWP, I, y, x, z, HH + 0.000001, JJ, II, KKC)

        yIMG = Ray(Msurf, 1)
        TANTH2 = Math.Tan(Ray(Msurf, 4) * PAI / 180)
        TFS = 0.0#
        If TANTH2 <> PYP Then
            '    TRAVETIVE MERIDIONAL OBERATION
            TFS = -(yIMG - Yref) / (TANTH2 - PYP)
        Else
        End If
        '**************************************************
        TSKEW_forOptim(NWP, I, y, x, z, HH, JJ + 0.000001, II, KKC)


        xIMG = Ray(Msurf, 2)
        TANSI2 = Math.Tan(Ray(Msurf, 5) * PAI / 180)
        SFS = 0.0#
        ' This uses the same quotient in the sagittal direction, with the 1e-6 step applied to JJ.
        If TANSI2 <> PXP Then
            '    TRAVETIVE SAGITTAL OBERATION
            SFS = -(xIMG - Qref) / (TANSI2 - PXP)
        Else
        End If
        ' The perturbed traces overwrote yIMG and xIMG, so the reference image coordinates are put
        ' back before TFSSFS marks the results as valid.
        yIMG = Yref
        xIMG = Qref
        TFSSFS = 1

        '-------------------------------------------------------------
        If EvalMode = 1 Then
            TEMP = 0.0#
            ' The 0.01 threshold prevents a near-zero shift from producing a huge reciprocal;
            ' below it the term stays 0.
            If Math.Abs(TFS) >= 0.01 Then TEMP = -1000 / TFS
            TESMP = 0.0#
            If Math.Abs(SFS) >= 0.01 Then TESMP = -1000 / SFS
            TEMP = -TEMP
            TESMP = -TESMP
            ' For each further wavelength, PRAYT runs, and TEMPW and TESMPW hold -1000/TFS and
            ' -1000/SFS offset by the negated first-pass values; for example, an unchanged TFS of
            ' -0.5 gives 2000 − 2000 = 0.
            For MMM = 2 To Nwave
                II = 0

                PRAYT(NWP, NRAY, I, y, x, z, HH, JJ, II)
                If Math.Abs(TFS) >= 0.01 Then TEMPW = -1000 / TFS + TEMP    'ロス
                If Math.Abs(SFS) >= 0.01 Then TESMPW = -1000 / SFS + TESMP 'ロス
            Next MMM
        End If
    End Sub
End Module
