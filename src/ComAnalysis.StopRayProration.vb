' Finds, for a target ray height on the aperture-stop surface, the first-surface ray coordinates
' aimed at it, then projects that ray onto the first surface's vertex plane and onto the
' entrance-pupil plane; a glass-catalog lookup by name prefix follows. RayStop按分 gets the
' coordinates by linear proration between chief and rim values, while RayStopYtoX bisects in Y
' with X at zero, then in X with that Y, tracing through TSKEWstop at each step. Both need Chief1
' and the shared rim values set beforehand, and leave results in shared
' PlaneY1/PlaneX1/PlaneYe/PlaneXe and IERRAY.
Option Strict Off
Option Explicit On

Imports MIVIRO.CommonVariables
Imports MIVIRO.OpticalPathDifference
Imports MIVIRO.Rayt
Imports System.Math
Imports System.Convert

Partial Module ComAnalysis

    ' 開口制限光 Stop

    Public Chief1 As Double

    ' RayStop按分
    ' 開口制限面での高さ Ystp, Xstp から,瞳上の光線位置を按分で求める。
    '
    ' パラメータ
    ' IW         波長の順位
    ' FY         最大物体高
    ' FX         F.X.
    ' FZ         OBJECT Z
    ' Ystp       開口制限光で追跡した光線の像高
    ' Xstp
    ' IRTN       スキュー光線追跡のリターン
    Public Sub RayStop按分(ByRef IW As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Ystp As Double, ByRef Xstp As Double, ByRef IRTN As Object, ByRef PrinFlag As Object)     ' Ystp : 開口制限光群による最大高さ


        Dim Hiyy, Yreal, Xreal, HeightY, HeightX, RaYknown, RaX, hiz As Double ' HeightY, HeightX : 開口制限光の像高
        Dim KK As Short
        Dim RAG(2), DummyRaY As Double
        ' Clears the error pair so a failure from an earlier call is not reported; a rejected
        ' height sets it to 11, 1 with IRTN = -1.
        IERRAY(1) = 0
        IERRAY(2) = 0
        KK = 0
        Dim MKHFLAG, INROUT, IRTYP, IWW, ICENT, SagFlag As Short ' MKHFLAG : make it for ABCD (ytox or xtoy) INROUT : how to make the initial ray(in or out)
        Dim CLAREND, DELP As Double
        MKHFLAG = PrinFlag
        CLAREND = Clap(1)
        Dim RaYU, RaYL, RaXU, RaXL, RayOkeyE, RayOkeyR, ChiefRealY, Vnumber, ChfHofY, ChfHofX, NUM, OPDMX, OPDMI, OPDCT, XtmpOBJ, YtmpOBJ As Double
        CENINC = 0.2
        INROUT = 0
        IWW = 0
        IRTYP = 0
        IRTN = 0
        ICENT = 0
        Dim CENRAD, CLAPEND As Double
        CLAPEND = Clap(ASTOP)
        CLAREND = Clap(1)

        ' 瞳あらが存在しない場合を除くコード
        Dim MODELASTOP As Double = Sqrt((Ystp) ^ 2 + (Xstp) ^ 2)
        ' Heights within 1e-6 of the centre or of a rim stop height reuse the known chief or rim
        ' coordinates directly; the first matching test wins, so (0, 0) always gives the chief
        ' ray.
        If System.Math.Abs(Ystp) < 0.000001 And Math.Abs(Xstp) < 0.000001 Then
            RaYknown = Chief1
            RaX = 0
        ElseIf System.Math.Abs(Ystp - RimYUstp) < 0.000001 And Math.Abs(Xstp) < 0.000001 Then
            RaYknown = RimYU1
            RaX = 0
        ElseIf System.Math.Abs(Ystp - RimYLstp) < 0.000001 And Math.Abs(Xstp) < 0.000001 Then
            RaYknown = RimYL1
            RaX = 0
        ElseIf System.Math.Abs(Xstp - RimXUstp) < 0.000001 And Math.Abs(Ystp) < 0.000001 Then
            RaYknown = Chief1
            RaX = RimXU1
        ElseIf System.Math.Abs(Xstp + RimXUstp) < 0.000001 And Math.Abs(Ystp) < 0.000001 Then
            RaYknown = Chief1
            RaX = -RimXU1
        Else
            'MODE tos : 0.001 --> 0.000001
            ' 開口制限で追跡されたﾚｲの位置が瞳あらの範囲外の条件
            If MODELASTOP > CLAPEND Then
                IRTN = -1
                IERRAY(1) = 11
                IERRAY(2) = 1
                Exit Sub
            End If
            ' Also rejects points outside the box spanned by the rim stop heights, which can be
            ' tighter than the radius test.
            If Ystp > RimYUstp Or Ystp < RimYLstp Or Xstp > RimXUstp Or Xstp < -RimXUstp Then
                IRTN = -1
                IERRAY(1) = 11
                IERRAY(2) = 1
                Exit Sub
            End If
            If Abs(Ystp - RimYUstp) < 0.000001 Then
                Hiyy = RimYUstp - Ystp
                RayU = RimYU1
                RayL = RimYU1
            ElseIf Abs(Ystp) < 0.000001 Then
                Hiyy = RimYUstp - Ystp
                RayU = Chief1
                RayL = Chief1
            ElseIf Abs(Ystp - RimYLstp) < 0.000001 Then
                Hiyy = RimYLstp - Ystp
                RayU = RimYL1
                RayL = RimYL1
            ElseIf RimYLstp < Ystp And Ystp < RimYUstp Then
                Hiyy = RimYUstp - Ystp
                RayU = RimYU1
                RayL = RimYL1
            End If

            ' Scales the chief-to-rim offset by Ystp over the first surface's clear aperture, e.g.
            ' Chief1 = 0, RimYU1 = 10, Clap(1) = 5, Ystp = 2 gives 10 * 2 / 5 = 4.
            If Ystp >= 0 Then
                RaYknown = (RimYU1 - Chief1) * Ystp / CLAREND + Chief1
            Else
                RaYknown = -(RimYL1 - Chief1) * Ystp / CLAREND + Chief1
            End If

            ' X is prorated the same way but centred on 0, using RimXU1 for both signs.
            If Xstp >= 0 Then
                RaX = (RimXU1 - 0) * Xstp / CLAREND
            Else
                RaX = -(-RimXU1 - 0) * Xstp / CLAREND
            End If
        End If


        ' Traces the chosen ray so the shared ray data matches these coordinates.
        TSKEWstop(IW, KK, FY, FX, FZ, RaYknown, RaX, ICENT, CLAPEND, MKHFLAG)

        ' Gets the sag hiz of surface 1 at the ray point, needed because the ray crosses the
        ' surface at axial position hiz rather than at the vertex.
        SAGZ(1, RaYknown, RaX, hiz, SagFlag)

        ' Similar triangles on the line from the object point (FY, Th(0) before the vertex)
        ' through the surface point; e.g. FY = 0, RaYknown = 2, Th(0) = 100, hiz = 0 gives 2.
        PlaneY1 = (((RaYknown - FY) * Th(0)) / (Th(0) + hiz)) + FY
        PlaneX1 = (((RaX - FX) * Th(0)) / (Th(0) + hiz)) + FX
        PlaneZ1 = 0

        ' 物体位置がある場合


        If Abs(Th(0)) < 10 ^ 8 Then
            ' Same line carried a further EntPupil; with the numbers above and EntPupil = 10,
            ' PlaneYe = 2 * 110 / 100 = 2.2.
            PlaneYe = (((RaYknown - FY) * (Th(0) + EntPupil)) / (Th(0) + hiz)) + FY
            PlaneXe = (((RaX - FX) * (Th(0) + EntPupil)) / (Th(0) + hiz)) + FX
            PlaneZe = 0
        ElseIf Abs(Th(0)) >= 10 ^ 8 Then
            ' For a distant object the line from the object point is replaced by a slope
            ' RayObjYtemp * Tan(pai * FANG / 180) (X likewise), extended from the surface point at
            ' z = hiz to z = EntPupil.
            pai = PAIU
            ' coef=Tan(pai*field/180)
            ' b=-Ybar-a * Xbar
            CoefYa = RayObjYtemp * Tan(pai * FANG / 180)
            CoefYb = -RaYknown - CoefYa * hiz
            ' plane height=a*(Z-Xbar)+Y-Object
            PlaneYe = (CoefYa * (EntPupil - hiz)) + RaYknown
            CoefXa = RayObjXtemp * Tan(pai * FANG / 180)
            CoefXb = -RaX - CoefXa * hiz
            PlaneXe = (CoefXa * (EntPupil - hiz)) + RaX
            ' Virtual plane
            PlaneZe = 0
        End If

    End Sub


    ' RayStopYtoX
    ' 開口制限面での高さ Ystp, Xstp を通る光線を,Y方向,X方向の順に探索して求める。
    Public Sub RayStopYtoX(ByRef IW As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Ystp As Double, ByRef Xstp As Double, ByRef IRTN As Object, ByRef PrinFlag As Object)     ' Ystp : 開口制限光群による最大高さ

        Dim Kx, KFLAG, KK2, KK4 As Short
        Dim Hiyy, Hixx, Yreal, Xreal, HeightY, HeightX, RaYknown, RaXknown As Double ' HeightY, HeightX : 開口制限光の像高

        Dim XX, Zed As Double
        Dim KK As Short
        Dim RAG(2), DummyRaY As Double
        IERRAY(1) = 0
        IERRAY(2) = 0
        KK = 0
        Dim MKHFLAG, INROUT, IRTYP, KP, ICENT, SagFlag As Short ' MKHFLAG : make it for ABCD (ytox or xtoy) INROUT : how to make the initial ray(in or out)
        Dim hiz, CLAREND, CENRAD As Double
        MKHFLAG = PrinFlag
        CLAREND = Clap(1)
        Dim RaYU, RaYL, RaXU, RaXL, RayOkeyE, RayOkeyR As Double
        CENINC = 0.2
        KP = 0
        Kx = 0
        IRTN = 0
        ICENT = 0
        Dim CLAPEND As Double
        CLAPEND = Clap(ASTOP)
        CLAREND = Clap(1)

        ' 瞳あらが存在しない場合を除くコード

        Dim MODELASTOP As Double = Math.Sqrt((Ystp) ^ 2 + (Xstp) ^ 2)
        ' Same special cases as the proration routine but with a looser 0.001 tolerance.
        If System.Math.Abs(Ystp) < 0.001 And Math.Abs(Xstp) < 0.001 Then
            RaYknown = Chief1
            RaXknown = 0
        ElseIf System.Math.Abs(Ystp - RimYUstp) < 0.001 And Math.Abs(Xstp) < 0.001 Then
            RaYknown = RimYU1
            RaXknown = 0
        ElseIf System.Math.Abs(Ystp - RimYLstp) < 0.001 And Math.Abs(Xstp) < 0.001 Then
            RaYknown = RimYL1
            RaXknown = 0
        ElseIf System.Math.Abs(Xstp - RimXUstp) < 0.001 And Math.Abs(Ystp) < 0.001 Then
            RaYknown = Chief1
            RaXknown = RimXU1
        ElseIf System.Math.Abs(Xstp + RimXUstp) < 0.001 And Math.Abs(Ystp) < 0.001 Then
            RaYknown = Chief1
            RaXknown = -RimXU1
        Else
            ' 開口制限で追跡されたﾚｲの位置が瞳あらの範囲外の条件
            If MODELASTOP > CLAPEND Then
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
            If Abs(Ystp - RimYUstp) < 0.001 Then
                RaYknown = RimYU1
            ElseIf Abs(Ystp) < 0.001 Then
                RaYknown = Chief1
            ElseIf Abs(Ystp - RimYLstp) < 0.001 Then
                RaYknown = RimYL1
            Else
                ' Brackets the Y coordinate between the rim value (RayU) and Chief1 (RayL); Hiyy's
                ' sign says which side of the target the rim lies.
                If 0 < Ystp And Ystp < RimYUstp Then
                    Hiyy = RimYUstp - Ystp
                    RayU = RimYU1
                    RayL = Chief1
                ElseIf RimYLstp < Ystp And Ystp < 0 Then
                    Hiyy = RimYLstp - Ystp
                    RayU = RimYL1
                    RayL = Chief1
                End If

                KP = 1
                Do
                    ' Bisection with X held at 0; e.g. bracket 0..10 traces 5 first, and if that
                    ' lands beyond the target on the rim side the bracket shrinks to 0..5.
                    RaYknown = (RayU + RayL) / 2
                    RaXknown = 0
                    TSKEWstop(IW, KK, FY, FX, FZ, RaYknown, RaXknown, ICENT, CLAPEND, MKHFLAG)
                    RayOkeyE = Ray(ASTOP, 1) - Ystp

                    ' Stops when the traced stop height is within CENEPS; otherwise at most 50
                    ' traces run and the last midpoint is kept.
                    If Math.Abs(RayOkeyE) < CENEPS Then Exit Do
                    ' A positive product means the trace overshot toward the rim, so the rim-side
                    ' end moves in; otherwise the chief-side end does.
                    If RayOkeyE * Hiyy > 0 Then
                        RayU = RaYknown

                    Else
                        RayL = RaYknown

                    End If

                    KP = KP + 1
                Loop While KP <= 50
            End If


            ' Calculate the Xstp by ray tracing limit by Y component
            ' under condition RaY

            If Abs(Xstp - RimXUstp) < 0.001 Then
                RaXknown = RimXU1
            ElseIf Abs(Xstp) < 0.001 Then
                RaXknown = 0
            ElseIf Abs(Xstp + RimXUstp) < 0.001 Then
                RaXknown = -RimXU1
            Else
                ' X is bracketed between the rim value with Xstp's sign and 0, with the Y found
                ' above held fixed.
                If 0 < Xstp And Xstp < RimXUstp Then
                    Hixx = RimXUstp - Xstp
                    RaXU = RimXU1
                    RaXL = 0
                ElseIf -RimXUstp < Xstp And Xstp < 0 Then
                    Hixx = -RimXUstp - Xstp
                    RaXU = -RimXU1
                    RaXL = 0
                End If

                ' Runs at most NCENT bisection steps; on no convergence the last midpoint is used.
                For Kx = 1 To NCENT
                    RaXknown = (RaXU + RaXL) / 2
                    MODELASTOP = Math.Sqrt((RaYknown) ^ 2 + (RaXknown) ^ 2)
                    TSKEWstop(IW, KK, FY, FX, FZ, RaYknown, RaXknown, ICENT, CLAPEND, MKHFLAG)
                    RayOkeyR = Ray(ASTOP, 2) - Xstp
                    ' Skips the retrace below because the trace just done already used the final
                    ' coordinates.
                    If Math.Abs(RayOkeyR) < CENEPS Then GoTo StopFound
                    If RayOkeyR * Hixx > 0 Then
                        RaXU = RaXknown

                    Else
                        RaXL = RaXknown

                    End If

                Next
            End If

        End If

        ' Retraces with the final pair, since a special case may have done no trace or the last
        ' trace may have used a different X.
        TSKEWstop(IW, KK, FY, FX, FZ, RaYknown, RaXknown, ICENT, CLAPEND, MKHFLAG)

StopFound:
        ' Projection as in the proration routine, now on the coordinates found by search.
        SAGZ(1, RaYknown, RaXknown, hiz, SagFlag)

        PlaneY1 = (((RaYknown - FY) * Th(0)) / (Th(0) + hiz)) + FY
        PlaneX1 = (((RaXknown - FX) * Th(0)) / (Th(0) + hiz)) + FX
        PlaneZ1 = 0

        ' 物体位置がある場合

        If Abs(Th(0)) < 10 ^ 8 Then
            PlaneYe = (((RaYknown - FY) * (Th(0) + EntPupil)) / (Th(0) + hiz)) + FY
            PlaneXe = (((RaXknown - FX) * (Th(0) + EntPupil)) / (Th(0) + hiz)) + FX
            PlaneZe = 0
        ElseIf Abs(Th(0)) >= 10 ^ 8 Then
            pai = PAIU
            ' coef=Tan(pai*field/180)
            ' b=-Ybar-a * Xbar
            CoefYa = RayObjYtemp * Tan(pai * FANG / 180)
            CoefYb = -RaYknown - CoefYa * hiz
            ' plane height=a*(Z-Xbar)+Y-Object
            PlaneYe = CoefYa * (EntPupil - hiz) + RaYknown
            CoefXa = RayObjXtemp * Tan(pai * FANG / 180)
            CoefXb = -RaXknown - CoefXa * hiz
            PlaneXe = CoefXa * (EntPupil - hiz) + RaXknown
            ' Virtual plane
            PlaneZe = 0
        End If

    End Sub

    ' SearchCtlg  20060531 change Japanese typing line to English
    ' ガラス名を含む文字列から指数及び係数を取り出す
    ' Search Ctlg で硝種名の部分ｻｰﾁが出来ず不可
    Public Sub SearchCtlg(ByRef TestName As String, ByRef FoundMakerCatalog As Short)

        Dim KK, KKK As Short
        Dim TestType As String
        ' The first two characters select the catalog; shorter names or names without a listed
        ' prefix go to the default case.
        TestType = Mid(TestName, 1, 2)

        ' Each case searches only when that catalog has entries, passing its count, label and
        ' name, index and coefficient arrays to SearchCtlgFound, which reports through
        ' FoundMakerCatalog.
        Select Case TestType
            Case "J-"

                If NbrHikari > 0 Then
                    SearchCtlgFound(TestName, NbrHikari, "HIKARI", HikariName, HikariIndex, HikariCoef _
                     , FoundMakerCatalog)
                End If
            Case "Q-"

                If NbrHikari > 0 Then
                    SearchCtlgFound(TestName, NbrHikari, "HIKARI", HikariName, HikariIndex, HikariCoef _
                     , FoundMakerCatalog)

                End If
            Case "K-"

                If NbrSumita > 0 Then
                    SearchCtlgFound(TestName, NbrSumita, "SUMITA", SumitaName, SumitaIndex, SumitaCoef _
                     , FoundMakerCatalog)
                End If
            Case "S-"

                If NbrOhara > 0 Then
                    SearchCtlgFound(TestName, NbrOhara, "OHARA", OharaName, OharaIndex, OharaCoef _
                     , FoundMakerCatalog)
                End If
            Case "L-"

                If NbrOhara > 0 Then
                    SearchCtlgFound(TestName, NbrOhara, "OHARA", OharaName, OharaIndex, OharaCoef _
                     , FoundMakerCatalog)
                End If

            Case Else
                KK = 0
                If NbrSchott > 0 Then
                    SearchCtlgFound(TestName, NbrSchott, "SCHOTT", SchottName, SchottIndex, SchottCoef _
                     , FoundMakerCatalog)
                End If
                ' KK is not changed by the first search, so the second catalog is searched
                ' whenever its count is positive.
                If KK = 0 And NbrHoya > 0 Then
                    SearchCtlgFound(TestName, NbrHoya, "HOYA", HoyaName, HoyaIndex, HoyaCoef _
                     , FoundMakerCatalog)
                End If

        End Select

    End Sub


End Module
