' Traces one real skew ray from the object point (FX, FY, FZ) through every surface of the current
' lens data and turns its path into an optical path difference against a reference sphere at the
' image. The aim point (Xr, Yr) is first placed on surface 1 or on the entrance pupil and
' converted to direction cosines. SKEW is then called surface by surface, filling the shared Ray
' table, and a second pass sums index-scaled segment lengths into OPLttl. A call with RayInterFace
' = 1 stores the reference values (ChiefYb, OPLchief) that other calls read, so that ray must be
' traced first; other rays go through SKEWXP to the reference sphere to give OPDval. The thickness
' DEFINI.Th(Msurf - 1) is widened during the trace and restored on every exit taken after the
' change.
Option Strict Off
Option Explicit On
Partial Module ComAnalysis
    ''' <summary>
    ''' All arguments are ByRef Object and are read through their default values. IAOCHK nonzero
    ''' turns on aperture checks, MemoSave = 1 copies the ray table into DEFINI.DataMemory, and
    ''' PrinFlag nonzero allows the surface-1 sag message box.
    ''' </summary>
    Public Sub TSKEW_OpdForRealSys(ByRef IW As Object, ByRef IAOCHK As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Yr As Object, ByRef Xr As Object, ByRef MemoSave As Object, ByRef PrinFlag As Object)
        'UPGRADE_WARNING: オブジェクト IAOCHK の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        'UPGRADE_WARNING: オブジェクト FZ の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        'UPGRADE_WARNING: オブジェクト FY の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        'UPGRADE_WARNING: オブジェクト IW の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。

        '計算開始
        'エラーのときは
        On Error GoTo ErrHandler
        ' Cleared on entry, so a caller sees 90 only when this call's reference-sphere step
        ' failed.
        ImageOpdError = 0

        Dim Pi As Double
        Dim YUX As Double
        Dim XUX As Double
        Dim ZUX As Double
        Dim YC As Double
        Dim XC As Double
        Dim U As Double
        ' PAIU serves as pi for every degree conversion below.
        Pi = PAIU
        Dim YLink As Double
        Dim YA As Double
        Dim ZA As Double
        Dim ZC As Double
        Dim ZC1 As Double
        Dim RN1 As Double
        Dim Sine As Double
        Dim ABR As Double
        Dim X4 As Double
        Dim Y4 As Double
        Dim Z4 As Double
        Dim CLAP As Double
        Dim ISSINT As Short
        Dim XN As Double
        Dim YN As Double
        Dim ZN As Double
        Dim XC2 As Double
        Dim YC2 As Double
        Dim ZC2 As Double


        Dim AbU2 As Double
        Dim PrinFlag1 As Short
        'UPGRADE_WARNING: オブジェクト PrinFlag の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        PrinFlag1 = PrinFlag


        ' IERRAY(1) receives the trace status and IERRAY(2) the surface reached; both are reset so
        ' that early exits report values from this call.
        IERRAY(1) = 0
        IERRAY(2) = 0
        'UPGRADE_WARNING: オブジェクト FY の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        YUX = FY
        'UPGRADE_WARNING: オブジェクト FX の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        XUX = FX
        'UPGRADE_WARNING: オブジェクト FZ の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        ZUX = FZ

        'UPGRADE_WARNING: オブジェクト Yr の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        '像の姿勢による分岐
        If RayInterFace <> 0 Then
            YC = Yr
            'UPGRADE_WARNING: オブジェクト Xr の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
            XC = Xr
        Else

            ' Aplanatic aiming above object NA 0.1 also takes the aim point unchanged.
            If AplanaticAiming = 1 And ObjNA > 0.1 Then
                YC = Yr
                'UPGRADE_WARNING: オブジェクト Xr の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
                XC = Xr
            Else
                ' When Th(0) + EntPupil is negative the aim point is mirrored. Example: Th(0) =
                ' -50 and EntPupil = 20 give -30, so Yr = 2 becomes YC = -2.
                If DEFINI.Th(0) + EntPupil < 0# Then
                    'UPGRADE_WARNING: オブジェクト Yr の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。

                    YC = -Yr
                    'UPGRADE_WARNING: オブジェクト Xr の既定プロパティを解決するために、リンク トークンを追加する必要があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
                    XC = -Xr

                Else
                    YC = Yr
                    XC = Xr
                End If


            End If

        End If

        Dim YC0 As Double
        Dim XC0 As Double
        Dim MyAppFName As String

        ' YC0 and XC0 keep the aim point before the stop branch adds the pupil-plane offsets.
        YC0 = YC
        XC0 = XC


        '入射像点が入射瞳位置となす角度を求める
        If ASTOP = 0 Then
            ' With ASTOP = 0 the aim point lies on surface 1 at sag ZC. A nonzero ISSINT means the
            ' sag is undefined there, and the ray is dropped with IERRAY(2) = 1 before any Ray row
            ' is written.
            SAGZ(1, YC, XC, ZC, ISSINT)

            If ISSINT <> 0 Then
                If PrinFlag1 <> 0 Then

                    If Language = "ENG" Then
                        MsgBox("Ray intersects to the point at 1st surface where Sag value is not defined.")
                    Else
                        MsgBox("光線が第1面の『サグ値が定義できない座標』に入射しようとしています。")
                    End If

                End If
                IERRAY(1) = ISSINT
                IERRAY(2) = 1
                Exit Sub
            Else
                ZC1 = ZC
            End If

        End If

        If ASTOP = 0 Then
            ' Direction cosines run from the object point to the aim point. Example: object at the
            ' origin, aim (3, 0) and axial distance 4 give RN1 = 5, YLink = 0.6, ABR = 0 and ZA =
            ' 0.8. RN1 is negated for a negative axial distance, which keeps ZA non-negative and
            ' flips the lateral cosines instead.
            RN1 = (YC - YUX) ^ 2 + (XC - XUX) ^ 2 + (DEFINI.Th(0) + ZC1 - ZUX) ^ 2
            RN1 = System.Math.Sqrt(RN1)
            If (DEFINI.Th(0) + ZC1 - ZUX) < 0 Then RN1 = -RN1
            ABR = (XC - XUX) / RN1
            YLink = (YC - YUX) / RN1
            ZA = (DEFINI.Th(0) + ZC1 - ZUX) / RN1

        Else
            Dim StopImZe As Double
            ' With a stop the aim point lies on the entrance pupil plane, EntPupil beyond surface
            ' 1, instead of on the surface.
            StopImZe = EntPupil

            If IncidentTelecen = 1 Then ' 軸外し緩和方法 = テレセントリック

            Else

                ' Unless the telecentric setting is on, a finite object (|Th(0)| < 1e8) shifts the
                ' saved aim point by PlaneYeCt and PlaneXeCt. An object at 1e8 or farther shifts
                ' the raw Yr and Xr instead.
                If RayInterFace = 0 Then
                    '像の姿勢による分岐
                    If System.Math.Abs(DEFINI.Th(0)) < 1.0E+08 Then
                        YC = YC0 + PlaneYeCt
                        XC = XC0 + PlaneXeCt
                        If DEFINI.Th(0) + EntPupil < 0# Then
                            YC = YC0 + PlaneYeCt
                            XC = XC0 + PlaneXeCt
                        End If
                    Else
                        YC = Yr + PlaneYeCt
                        XC = Xr + PlaneXeCt
                    End If
                End If
            End If


            RN1 = (YC - YUX) ^ 2 + (XC - XUX) ^ 2 + (DEFINI.Th(0) + StopImZe) ^ 2
            RN1 = System.Math.Sqrt(RN1)
            If (DEFINI.Th(0) + StopImZe) < 0 Then RN1 = -RN1
            ABR = (XC - XUX) / RN1
            YLink = (YC - YUX) / RN1
            ZA = (DEFINI.Th(0) + StopImZe) / RN1

            ' SKEWEP, called with surface index 1, carries the ray from the pupil plane to surface
            ' 1. Its hit point seeds the surface loop, and a nonzero ISSINT ends the trace with
            ' IERRAY(2) = 1.
            SKEWEP(IW, 1, ABR, YLink, ZA, XC, YC, ZC1, XN, YN, ZN, X4, Y4, Z4, XC2, YC2, ZC2, ISSINT)
            XC = XC2
            YC = YC2
            ZC1 = ZC2

            If ISSINT <> 0 Then
                IERRAY(1) = ISSINT
                IERRAY(2) = 1
                Exit Sub
            End If
        End If
        ' U and AbU2 are the X and Y slope angles in degrees. For negative ZA, 180 is added or
        ' subtracted by the sign of the lateral cosine, which gives the full -180..180 range.
        ' Example: ABR = 0.6 and ZA = -0.8 give atan(-0.75) = -36.87, then 143.13.
        U = System.Math.Atan(ABR / ZA) * 180 / Pi
        AbU2 = System.Math.Atan(YLink / ZA) * 180 / Pi
        If ZA < 0 Then
            '----Series 1----
            If ABR >= 0 Then
                U += 180
            End If
            If ABR < 0 Then
                U -= 180
            End If
            If YLink >= 0 Then
                AbU2 = AbU2 + 180
            End If
            If YLink < 0 Then
                AbU2 = AbU2 - 180
            End If
        End If
        '-----Ray(1,I)----
        Ray(0, 1) = YUX
        ' Row 0 holds the object point and incident ray: columns 1 to 3 position, 4 and 5 slope
        ' angles, 7 and 8 the angle from the axis, 9 radial height, and 10 to 12 cosines in Y, X,
        ' Z order.
        Ray(0, 2) = XUX
        Ray(0, 3) = ZUX
        Ray(0, 4) = AbU2
        Ray(0, 5) = U
        Ray(0, 7) = ArcCos(ZA) * 180 / Pi
        Ray(0, 8) = ArcCos(ZA) * 180 / Pi
        Ray(0, 9) = System.Math.Sqrt(YUX * YUX + XUX * XUX)
        Ray(0, 10) = YLink
        Ray(0, 11) = ABR
        Ray(0, 12) = ZA

        Dim hTh As Double
        Dim ThSaved As Boolean
        ' The last real surface's thickness is stretched by the image gap and DefocusZ so that the
        ' loop reaches the defocused image plane. Example: 10 + 90 + 0.5 = 100.5. ThSaved tells
        ' the error handler that hTh is valid.
        hTh = DEFINI.Th(DEFINI.Msurf - 1)
        ThSaved = True
        DEFINI.Th(DEFINI.Msurf - 1) = DEFINI.Th(DEFINI.Msurf - 1) + DEFINI.Th(DEFINI.Msurf) + DefocusZ

        Dim CosA As Double
        Dim AngA As Double
        Dim CosI As Double
        Dim AngI As Double
        Dim CosR As Double
        Dim AngR As Double
        Dim SignR As Double
        Dim RootR As Double
        Dim SlopeX As Double
        Dim SlopeY As Double
        Dim NormLen As Double
        Dim NormX As Double
        Dim NormY As Double
        Dim NormZ As Double

        Dim I As Short
        ' Each pass hands the current point and cosines to SKEW, records the hit in row I, writes
        ' the next start point into row I + 1, and then moves the ray on to the outgoing point and
        ' cosines.
        For I = 1 To DEFINI.Msurf
            SKEW(IW, I, ABR, YLink, ZA, XC, YC, ZC1, XN, YN, ZN, X4, Y4, Z4, XC2, YC2, ZC2, ISSINT)

            Ray(I, 1) = YC
            Ray(I, 2) = XC
            Ray(I, 3) = ZC1
            CLAP = System.Math.Sqrt(YC * YC + XC * XC)
            ' The checks run only with IAOCHK nonzero and CaObOffFlag not 1. A radial height above
            ' Clap(I) + 1e-8, when IClap(I) is set, gives status 6; one below a positive COBS(I)
            ' gives status 7. Either status ends the trace.
            If IAOCHK = 0 Then
            Else
                If CaObOffFlag = 1 Then GoTo P_2000
                If DEFINI.IClap(I) = 0 Then GoTo P_1000
                If CLAP <= DEFINI.Clap(I) + 0.00000001 Then GoTo P_1000
                ISSINT = 6
                Exit For
P_1000:
                If DEFINI.COBS(I) <= 0 Then GoTo P_2000
                If CLAP > DEFINI.COBS(I) - 0.00000001 Then GoTo P_2000
                ISSINT = 7
                Exit For
            End If

P_2000:


            ' Status 4 leaves the loop before row I's angle columns are written, so those columns
            ' keep whatever they held before.
            If ISSINT = 4 Then Exit For
            '-----Ray(1,I)----
            U = System.Math.Atan(X4 / Z4) * 180 / Pi
            AbU2 = System.Math.Atan(Y4 / Z4) * 180 / Pi
            If Z4 < 0 Then
                '----Series 1----
                If X4 >= 0 Then
                    U += 180
                End If
                If X4 < 0 Then
                    U -= 180
                End If
                If Y4 >= 0 Then
                    AbU2 = AbU2 + 180
                End If
                If Y4 < 0 Then
                    AbU2 = AbU2 - 180
                End If
            End If
P_2050:
            Sine = ArcCos(Z4) * 180.0# / Pi
            ' CosA dots the incoming ray with the unnormalised sphere normal (-cx, -cy, 1 - cz).
            ' Near the axis (r² < 1e-8) that form is kept. On conic or aspheric surfaces the
            ' normalised normal from SKEW is used instead, and a zero-length normal gives status
            ' 4.
            CosA = (-XC * ABR - YC * YLink) * DEFINI.CV(I) + (1.0# - ZC1 * DEFINI.CV(I)) * ZA
            RN1 = XC * XC + YC * YC
            If RN1 < 0.00000001 Then GoTo P_2055

            If (DEFINI.Conic(I) <> 0# Or DEFINI.ASPV(I, 1) <> 0# Or DEFINI.ASPV(I, 2) <> 0# Or DEFINI.ASPV(I, 3) <> 0# Or DEFINI.ASPV(I, 4) <> 0#) Then

                RN1 = XN * XN + YN * YN + ZN * ZN
                If RN1 <= 0.0# Then
                    ISSINT = 4
                    Exit For
                End If
                CosA = (ABR * XN + YLink * YN + ZA * ZN) / System.Math.Sqrt(XN * XN + YN * YN + ZN * ZN)
            End If
P_2055:
            ' Clamping keeps ArcCos inside its domain when rounding pushes a cosine just past ±1.
            If CosA > 1 Then CosA = 1
            If CosA < -1 Then CosA = -1
            AngA = ArcCos(CosA) * 180.0# / Pi
            If I > 0 And ISSINT = 0 Then
                '入射面の法線と入射光線のなす角度を求めています
                CosI = -ABR * XC * DEFINI.CV(I) - YLink * YC * DEFINI.CV(I) - ZA * (ZC1 * DEFINI.CV(I) - 1.0#)

                ' The normal is rebuilt from slopes. The conic term is c·x/sqrt(1 - (1 + k)c²r²),
                ' and ASPV 1 to 4 act as coefficients of r⁴, r⁶, r⁸ and r¹⁰, so term n adds
                ' 2x·n·A·r^(2n-2). Check: c = 0.01, y = 10 gives a slope of 0.1005 and a normal of
                ' (-0.1, 0.995).
                If DEFINI.Conic(I) <> 0# Or DEFINI.IASPV(I) <> 0 Then
                    RN1 = XC * XC + YC * YC
                    SlopeX = 1 - DEFINI.CV(I) * DEFINI.CV(I) * (DEFINI.Conic(I) + 1) * RN1
                    '--------------------------------------------------------------
                    SlopeX = System.Math.Sqrt(SlopeX)
                    SlopeX = DEFINI.CV(I) * XC / SlopeX
                    SlopeX = SlopeX + 2 * XC * (2 * DEFINI.ASPV(I, 1) * RN1)
                    SlopeX = SlopeX + 2 * XC * (3 * DEFINI.ASPV(I, 2) * System.Math.Pow(RN1, 2))
                    SlopeX = SlopeX + 2 * XC * (4 * DEFINI.ASPV(I, 3) * System.Math.Pow(RN1, 3))
                    SlopeX = SlopeX + 2 * XC * (5 * DEFINI.ASPV(I, 4) * System.Math.Pow(RN1, 4))

                    SlopeY = 1 - DEFINI.CV(I) * DEFINI.CV(I) * (DEFINI.Conic(I) + 1) * (XC * XC + YC * YC)
                    SlopeY = System.Math.Sqrt(SlopeY)
                    SlopeY = DEFINI.CV(I) * YC / SlopeY
                    SlopeY = SlopeY + 2 * YC * (2 * DEFINI.ASPV(I, 1) * RN1)
                    SlopeY = SlopeY + 2 * YC * (3 * DEFINI.ASPV(I, 2) * System.Math.Pow(RN1, 2))
                    SlopeY = SlopeY + 2 * YC * (4 * DEFINI.ASPV(I, 3) * System.Math.Pow(RN1, 3))
                    SlopeY = SlopeY + 2 * YC * (5 * DEFINI.ASPV(I, 4) * System.Math.Pow(RN1, 4))
                    NormLen = System.Math.Sqrt(SlopeX * SlopeX + SlopeY * SlopeY + 1)
                    NormX = -SlopeX / NormLen
                    NormY = -SlopeY / NormLen
                    NormZ = 1 / NormLen
                    CosI = ABR * NormX + YLink * NormY + ZA * NormZ
                    '--------------------------------------------------------------

                End If
                If CosI > 1 Then CosI = 1
                If CosI < -1 Then CosI = -1

                AngI = ArcCos(CosI) * 180.0# / Pi
                ' Snell's law uses indices from column 1 of Rn: cos R = ±sqrt(1 - (n/n')²(1 -
                ' cos²I)), with the sign taken from both index signs and cos I. Example: n = 1, n'
                ' = 1.5 and cos I = 0.8 give I = 36.87 and R = 23.58. A negative root means total
                ' internal reflection and sets status 4.
                SignR = DEFINI.Rn(I - 1, 1) / System.Math.Abs(DEFINI.Rn(I - 1, 1)) * DEFINI.Rn(I, 1) / System.Math.Abs(DEFINI.Rn(I, 1)) * CosI / System.Math.Abs(CosI)
                RootR = 1 - DEFINI.Rn(I - 1, 1) * DEFINI.Rn(I - 1, 1) / (DEFINI.Rn(I, 1) * DEFINI.Rn(I, 1)) * (1 - CosI * CosI)
                '--------------------------------------------------------------------------
                If RootR < 0 Then
                    ISSINT = 4
                    Exit For
                End If
                RootR = System.Math.Sqrt(RootR)
                CosR = SignR * RootR
                If (CosR > 1#) Then
                    CosR = 1#
                End If
                If (CosR < -1#) Then
                    CosR = -1#
                End If
                AngR = ArcCos(CosR) * 180.0# / Pi
            End If
            Ray(I, 4) = AbU2
            Ray(I, 5) = U
            Ray(I, 6) = 0
            Ray(I, 7) = AngA
            Ray(I, 8) = CLAP
            Ray(I, 9) = Sine
            Ray(I, 10) = Y4
            Ray(I, 11) = X4
            Ray(I, 12) = Z4
            Ray(I, 13) = AngI
            Ray(I, 14) = AngR
            ' The next row's start point, with Th(I + 1) added to Z, is written before the ISSINT
            ' test, so a failing ray still leaves its hand-off point in row I + 1.
            If I = DEFINI.Msurf Then Exit For '最終行なら回路を抜ける
            Ray(I + 1, 1) = YC2
            Ray(I + 1, 2) = XC2
            Ray(I + 1, 3) = ZC2 + DEFINI.Th(I + 1)
            If ISSINT <> 0 Then Exit For
            '-----Ray(1,I)----
            XC = XC2
            YC = YC2
            ZC1 = ZC2
            ABR = X4
            YLink = Y4
            ZA = Z4
        Next I
P_9000:

        '-----IERRAY(2)に光線追跡で最後まで到達した曲面の番号が入ってるはず
        Dim LastSurf As Short
        LastSurf = I
        If ISSINT = 1 Then LastSurf = I + 1
        IERRAY(1) = ISSINT
        IERRAY(2) = LastSurf
        ' ImageDirectionCheck is only incremented here, for clean rays whose last index is
        ' negative while the final Z cosine is positive.
        If ISSINT = 0 And DEFINI.Rn(DEFINI.Msurf - 1, 1) < 0 And Ray(DEFINI.Msurf, 12) > 0 Then ImageDirectionCheck = ImageDirectionCheck + 1
        YA = DEFINI.Th(0)
        ' RN1 is the plain distance from the object point to the vertex of surface 1. The first
        ' segment is measured relative to it.
        RN1 = Math.Sqrt(FY * FY + FX * FX + (YA - FZ) * (YA - FZ))

        Dim SC As Double
        Dim AP As Double
        Dim XP As Double
        Dim YP As Double
        Dim ZP As Double

        ' For a very distant object the first segment is measured from a foot point (XP, YP, ZP).
        ' That point is built from the CoefYa and CoefXa slopes and intercepts taken through the
        ' surface-1 hit and its sag SC.
        If System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08 Then
            YC = Ray(1, 1) '１面での位置。入射光は指軸に平行)
            XC = Ray(1, 2)
            SAGZ(1, YC, XC, SC, ISSINT)

            CoefYb = YC - CoefYa * SC
            CoefXb = XC - CoefXa * SC
            If CoefYa <> 0.0# Then
                AP = -1.0# / CoefYa
                XP = -CoefYb / (CoefYa - AP)
                YP = (CoefYa * XP) + CoefYb
            Else
                XP = 0.0#
                YP = (CoefYa * XP) + CoefYb
            End If
            If CoefXa <> 0.0# Then
                ZP = (CoefXa * XP) + CoefXb
            Else
                ZP = (CoefXa * XP) + CoefXb
            End If
        End If


        Dim ISURF As Short
        Dim ID As Short
        Dim CalcY1 As Double
        Dim CalcX1 As Double
        Dim CalcZ1 As Double
        Dim CalcY2 As Double
        Dim CalcX2 As Double
        Dim CalcZ2 As Double
        Dim BMY2 As Double
        Dim BMZ2 As Double
        Dim BMY1 As Double
        Dim CosL2 As Double
        Dim SinL2 As Double
        Dim SinL1 As Double
        Dim AH As Double
        Dim RN2 As Double

        ' Segments 0 to LastSurf - 1 are taken in turn. Each start is made local by subtracting
        ' Th(ID), then decentred by DEC(ID + 1, ·) or passed through CTILT. The length to the next
        ' hit, scaled by |Rn(ID, IW)|, goes into column 6 and is summed into OPLttl.
        ISURF = LastSurf - 1
        OPLttl = 0
        For I = 0 To ISURF

            ID = I
            CalcY1 = Ray(ID, 2)
            CalcX1 = Ray(ID, 1)
            CalcZ1 = Ray(ID, 3) - DEFINI.Th(ID)
            CalcY2 = CalcY1
            CalcX2 = CalcX1
            CalcZ2 = CalcZ1

            If DEFINI.ITILT(ID + 1) = 0 Then
                CalcY2 = CalcY1 - DEFINI.DEC(ID + 1, 2)
                CalcX2 = CalcX1 - DEFINI.DEC(ID + 1, 1)
            End If

            If DEFINI.ITILT(ID + 1) <> 0 Then
                CTILT(ID + 1, BMY2, BMZ2, BMY1, CalcY1, CalcX1, CalcZ1, CosL2, SinL2, SinL1, CalcY2, CalcX2, CalcZ2)
            End If

            If ID = 0 And System.Math.Abs(DEFINI.Th(0)) < 1.0E+08 Then
                AH = Ray(ID + 1, 3) - CalcZ2
                RN2 = (Ray(ID + 1, 2) - CalcY2) ^ 2 + (Ray(ID + 1, 1) - CalcX2) ^ 2 + (AH) ^ 2
                ' Example: a geometric length of 20 in index 1.5 gives 30. The first segment's
                ' sign follows AH and then has RN1 subtracted.
                RN2 = System.Math.Sqrt(RN2) * System.Math.Abs(DEFINI.Rn(ID, IW))
                If AH < 0# Then RN2 = -RN2
                Ray(ID, 6) = RN2 - RN1
                If DEFINI.Th(0) < 0# Then
                    RN2 = -Ray(ID, 6)
                End If

            Else

                If ID = 0 And System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08 Then

                    AH = Ray(ID + 1, 3) - XP
                    If CoefYa = 0.0# Then
                        RN2 = AH ^ 2
                    Else

                        RN2 = (Ray(ID + 1, 2) - ZP) ^ 2 + (Ray(ID + 1, 1) - YP) ^ 2 + (AH) ^ 2
                    End If
                    RN2 = System.Math.Sqrt(RN2) * System.Math.Abs(DEFINI.Rn(ID, IW))
                    If AH < 0# Then RN2 = -RN2
                    Ray(ID, 6) = RN2
                    If DEFINI.Th(0) < 0# Then
                        RN2 = -RN2
                    End If
                Else
                    AH = Ray(ID + 1, 3) - CalcZ2
                    RN2 = (Ray(ID + 1, 2) - CalcY2) ^ 2 + (Ray(ID + 1, 1) - CalcX2) ^ 2 + (AH) ^ 2
                    RN2 = System.Math.Sqrt(RN2) * System.Math.Abs(DEFINI.Rn(ID, IW))
                    ' On inner segments the sign flips when AH and the index disagree. AH = -5
                    ' with Rn = -1 stays positive, while AH = -5 with Rn = 1 turns negative. On
                    ' the last segment only the second of these cases flips.
                    If ID < (DEFINI.Msurf - 1) Then
                        If (AH < 0.0# And DEFINI.Rn(ID, IW) > 0.0#) Then
                            RN2 = -RN2
                        End If

                        If (AH > 0.0# And DEFINI.Rn(ID, IW) < 0.0#) Then
                            RN2 = -RN2
                        End If
                    End If
                    If ID = DEFINI.Msurf - 1 Then
                        If (AH < 0.0# And DEFINI.Rn(ID, IW) > 0.0#) Then
                            RN2 = -RN2
                        End If

                        If (AH > 0.0# And DEFINI.Rn(ID, IW) < 0.0#) Then
                            RN2 = RN2
                        End If
                    End If
                    Ray(ID, 6) = RN2

                End If
            End If

            OPLttl += Ray(ID, 6)
        Next

        ' For status 1 or 2, the path of the last counted segment is cleared in the table after
        ' OPLttl has already included it.
        If IERRAY(1) >= 1 And IERRAY(1) <= 2 Then Ray(ISURF, 6) = 0

        ' The image row has no onward segment, and its column 7 gets the final ray's angle from
        ' the axis.
        Ray(DEFINI.Msurf, 6) = 0.0#
        Ray(DEFINI.Msurf, 7) = ArcCos(Z4) * 180.0# / Pi

        Dim K As Short
        ' The copy covers rows 0 to Msurf with remapped columns: 7 and 8 get the incidence and
        ' refraction angles, and 9 gets the radial height. The total OPL is written to
        ' DataMemory(Msurf, 6) whatever MemoSave is.
        If MemoSave = 1 Then
            For K = 0 To DEFINI.Msurf
                DEFINI.DataMemory(K, 0) = Ray(K, 0)
                DEFINI.DataMemory(K, 1) = Ray(K, 1)
                DEFINI.DataMemory(K, 2) = Ray(K, 2)
                DEFINI.DataMemory(K, 3) = Ray(K, 3)
                DEFINI.DataMemory(K, 4) = Ray(K, 4)
                DEFINI.DataMemory(K, 5) = Ray(K, 5)
                DEFINI.DataMemory(K, 6) = Ray(K, 6)
                DEFINI.DataMemory(K, 7) = Ray(K, 13)
                DEFINI.DataMemory(K, 8) = Ray(K, 14)
                DEFINI.DataMemory(K, 9) = Ray(K, 8)
                DEFINI.DataMemory(K, 10) = Ray(K, 10)
                DEFINI.DataMemory(K, 11) = Ray(K, 11)
                DEFINI.DataMemory(K, 12) = Ray(K, 12)
            Next
        End If

        DEFINI.DataMemory(DEFINI.Msurf, 6) = OPLttl

        If Ray(DEFINI.Msurf - 1, 6) < 0 Then
            OPLttl = OPLttl
        End If


        ' With TADexist nonzero the call ends here, after restoring the thickness, without
        ' computing the reference sphere or OPD.
        If DEFINI.TADexist <> 0# Then
            DEFINI.Th(DEFINI.Msurf - 1) = hTh
            Exit Sub
        End If

        ' The reference ray stores its image slope and height and picks the sphere radius:
        ' IRefSphereImgPos 0 gives SphereEX, 1 gives SphereLX, and anything else gives SphereFX.
        ' OPLchief is OPLttl plus that radius's magnitude, and OPDval is zero.
        If RayInterFace = 1 Then
            ChiefYa = System.Math.Tan(Ray(DEFINI.Msurf - 1, 4) * Pi / 180.0#)
            ChiefYb = Ray(DEFINI.Msurf, 1)

            SphereImY = Ray(DEFINI.Msurf, 1)
            If IRefSphereImgPos = 0 Then
                SphereImR = SphereEX
            ElseIf IRefSphereImgPos = 1 Then
                SphereImR = SphereLX
            Else
                SphereImR = SphereFX
            End If

            If IRefSphereImgPos = 0 Then
                OPLchief = OPLttl + System.Math.Abs(SphereEX)
            ElseIf IRefSphereImgPos = 1 Then
                OPLchief = OPLttl + System.Math.Abs(SphereLX)
            Else
                OPLchief = OPLttl + System.Math.Abs(SphereFX)
            End If

            OPDval = 0.0#
        End If

        Dim YImg1 As Double
        Dim XImg1 As Double
        Dim SCIMG1 As Double
        Dim L As Short
        Dim SurfNo As Short
        Dim EMY As Double
        Dim DD As Double

        ' Other rays are taken relative to ChiefYb and passed to SKEWXP through a temporary
        ' three-surface system. It has a flat at the last surface with thickness reduced by sag
        ' SCIMG1, a gap equal to the radius (negated when Th is negative), and a sphere of
        ' curvature -1/radius. Example: a radius of 50 gives CvTemp(2) = -0.02, while a radius of
        ' 0 leaves the sphere flat.
        If Not (RayInterFace = 1) Then
            YC = Ray(DEFINI.Msurf, 1) - ChiefYb
            XC = Ray(DEFINI.Msurf, 2)
            ZC1 = Ray(DEFINI.Msurf, 3)
            YLink = Ray(DEFINI.Msurf - 1, 10)
            ABR = Ray(DEFINI.Msurf - 1, 11)
            ZA = Ray(DEFINI.Msurf - 1, 12)
            DEFINI.CvTemp(0) = 0.0#
            YImg1 = Ray(DEFINI.Msurf - 1, 1)
            XImg1 = Ray(DEFINI.Msurf - 1, 2)
            SAGZ(DEFINI.Msurf - 1, YImg1, XImg1, SCIMG1, ISSINT)

            'Sag値を考慮するよう介入措置
            DEFINI.ThTemp(0) = DEFINI.Th(DEFINI.Msurf - 1) - SCIMG1


            DEFINI.CvTemp(1) = 0.0#
            DEFINI.CvTemp(2) = 0.0#
            If IRefSphereImgPos = 0 Then
                DEFINI.ThTemp(1) = SphereEX
                If DEFINI.Th(DEFINI.Msurf - 1) < 0.0# Then DEFINI.ThTemp(1) = -DEFINI.ThTemp(1)
                If SphereEX <> 0.0# Then DEFINI.CvTemp(2) = -1.0# / SphereEX
                DEFINI.ThTemp(2) = -SphereEX

            ElseIf IRefSphereImgPos = 1 Then
                DEFINI.ThTemp(1) = SphereLX
                If DEFINI.Th(DEFINI.Msurf - 1) < 0.0# Then DEFINI.ThTemp(1) = -DEFINI.ThTemp(1)
                If SphereLX <> 0.0# Then DEFINI.CvTemp(2) = -1.0# / SphereLX
                DEFINI.ThTemp(2) = -SphereLX
            Else
                DEFINI.ThTemp(1) = SphereFX

                If DEFINI.Th(DEFINI.Msurf - 1) < 0.0# Then DEFINI.ThTemp(1) = -DEFINI.ThTemp(1)
                If SphereFX <> 0.0# Then DEFINI.CvTemp(2) = -1.0# / SphereFX
                DEFINI.ThTemp(2) = -SphereFX

            End If

            ' All temporary indices, rows 0 to 2 and columns 1 to 5, are set to 1.
            For L = 1 To 5
                DEFINI.RnTemp(0, L) = 1.0#
                DEFINI.RnTemp(1, L) = 1.0#
                DEFINI.RnTemp(2, L) = 1.0#
            Next L

            SurfNo = 1
            SKEWXP(IW, SurfNo, ABR, YLink, ZA, XC, YC, ZC1, XN, YN, ZN, X4, Y4, Z4, XC2, YC2, ZC2, ISSINT)

            ' A failure on the reference sphere sets code 90 and restores the thickness before
            ' leaving.
            If ISSINT <> 0 Then
                ImageOpdError = 90
                DEFINI.Th(DEFINI.Msurf - 1) = hTh
                Exit Sub
            End If

            XC2 = XC2
            ' Adding ChiefYb and SphereImR back puts the sphere hit into the same frame as the
            ' image plane.
            YC2 = YC2 + ChiefYb

            If DEFINI.ThTemp(1) < 0.0# Then
                ZC2 = ZC2 + SphereImR
            Else
                ZC2 = ZC2 + SphereImR
            End If


            ' XUX holds the Y and YUX the X of the last real surface hit, and ZUX its sag. EMY is
            ' that point's Z measured from the image plane.
            XUX = Ray(DEFINI.Msurf - 1, 1)
            YUX = Ray(DEFINI.Msurf - 1, 2)

            SAGZ(DEFINI.Msurf - 1, XUX, YUX, ZUX, ISSINT)

            EMY = -DEFINI.Th(DEFINI.Msurf - 1) + ZUX

            If DEFINI.Th(DEFINI.Msurf - 1) < 0.0# Then EMY = -DEFINI.Th(DEFINI.Msurf - 1) + ZUX

            DD = (YC2 - XUX) ^ 2 + (XC2 - YUX) ^ 2 + (ZC2 - EMY) ^ 2
            DD = System.Math.Sqrt(DD)

            ' The last segment's optical length is swapped for the distance DD to the sphere hit.
            ' Example: 120 - 40 + 40.3 = 120.3, so OPDval = -(120.3 - OPLchief). An aim point of
            ' (0, 0) forces OPD to zero.
            OPLarbit = OPLttl - Ray(DEFINI.Msurf - 1, 6) + DD

            If Yr = 0.0# And Xr = 0.0# Then
                OPLarbit = OPLchief
            End If

            OPDval = -(OPLarbit - OPLchief)
        End If


        If RayInterFace = 1 Then

        Else

        End If


        ' Normal exit, which puts back the thickness widened before the surface loop.
        DEFINI.Th(DEFINI.Msurf - 1) = hTh
        Exit Sub


ErrHandler:
        ' Once saved, hTh is restored before the message so that the data stays usable after a failure. Error
        ' 76 is reported as a missing path.
        If ThSaved Then DEFINI.Th(DEFINI.Msurf - 1) = hTh
        FileClose(9)

        If Language = "ENG" Then
            If Err.Number = 76 Then
                MsgBox("File Path not found - (ComAnalysis.OpdForRealSys) " & vbCrLf & MyAppFName, MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("Unexpected Srror--(ComAnalysis.OpdForRealSys) ", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        Else
            If Err.Number = 76 Then
                MsgBox("パスが見つかりません。-  - (ComAnalysis.OpdForRealSys) " & vbCrLf & MyAppFName, MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("予期しないエラーが発生しました--(ComAnalysis.OpdForRealSys) ", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If

        End If

        Exit Sub


    End Sub


End Module
