' Traces one ray from the object point (FY, FX, FZ) through surfaces 1 to Msurf, fills the shared
' Ray table with per-surface points, direction cosines and angles, and sums the per-segment
' optical path lengths into OPLttl. The launch direction is aimed straight at surface 1, or
' through SKEWEP when ASTOP is nonzero, and SKEW then carries the ray surface by surface; optional
' aperture checks can stop it with codes in IERRAY. A call with RayInterFace = 1 stores chief-ray
' values (ChiefYb, OPLchief, SphereImR) in module state. Other calls rely on those values: they
' trace the ray to a reference sphere with SKEWXP and set OPDval relative to OPLchief. Th(Msurf-1)
' is lengthened during the trace and restored from ThSave before every exit that follows the
' change.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module ComAnalysis
    ''' <summary>
    ''' IAOCHK nonzero turns on clear-aperture and obscuration checks, MemoSave = 1 copies the Ray
    ''' table into DataMemory, PrinFlag nonzero allows the sag-failure message box, and IW selects
    ''' the Rn column used for path lengths.
    ''' </summary>
    Public Sub TSKEW_OpdForVirtualSys(ByRef IW As Object, ByRef IAOCHK As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Yr As Object, ByRef Xr As Object, ByRef MemoSave As Object, ByRef PrinFlag As Object)
        'Computation of OPD for Virtual Optical Systems
        '   (Subroutine for View Analysis)
        'Callee    :  SKEWEP ,SKEW ,SKEWXP ,ARCCOS ,SAGZ ,CTILT
        Dim i, j, k, s, Pai As Double
        Dim XX, YY, R3, R3Abs, R3Abs0, RRR, y1, y2, y3 As Double
        Dim L, M, N, LD, MD, ND, CXX, CYY, CZZ, UAV, SV, PV As Double
        Dim CA, CC, AL, AM, AN, SL, SM, SN, lr, CQ, SignF, ALB As Double
        Dim Input1, Input2, TDEG, TDEG1, TDEG2, IncAng, RefAng As Double
        Dim XP, YP, ZP As Double
        Dim AAAAAZZ, GGGGGGY, GGGGGGX, CCCCCCZ, AAAAAYY, AAAAAXX As Double
        Dim ZSAVE, DCoefYaDfd, ModifPx, ModifPy, ModifPz As Double
        Dim II, JJ, ICNT, AY, AX As Short
        Dim IERR As Short
        Dim ThSave As Double
        Dim ErrMsg As String
        On Error GoTo ErrorHandler
        ThSave = DEFINI.Th(DEFINI.Msurf - 1)

        ImageOpdError = 0 'Reset
        Pai = PAIU
        Dim PW0 As Short = PrinFlag

        IERRAY(1) = 0
        IERRAY(2) = 0

        i = FY
        j = FX
        k = FZ
        Dim YrVal, XrVal As Double
        If RayInterFace <> 0 Then
            YrVal = Yr
            XrVal = Xr
        Else
            ' The aim coordinates are negated only when RayInterFace is 0, aplanatic aiming with
            ' ObjNA > 0.1 is off, and Th(0) + EntPupil < 0. Example: Th(0) = 10 and EntPupil = -15
            ' give -5, so Yr = 2 becomes -2.
            If AplanaticAiming = 1 And ObjNA > 0.1 Then
                YrVal = Yr
                XrVal = Xr
            Else
                If DEFINI.Th(0) + EntPupil < 0 Then
                    YrVal = -Yr
                    XrVal = -Xr
                Else
                    YrVal = Yr
                    XrVal = Xr
                End If
            End If
        End If
        YY = YrVal
        XX = XrVal
        ' With ASTOP = 0 the ray aims at the point of surface 1 above (YY, XX). If SAGZ fails
        ' there, IERRAY becomes (IERR, 1) and nothing is traced.
        If ASTOP = 0 Then
            SAGZ(1, YY, XX, R3, IERR)
            If IERR <> 0 Then
                If PW0 <> 0 Then
                    If Language = "ENG" Then
                        MsgBox("Ray intersects to the point at 1st surface where Sag value is not defined.")
                    Else
                        MsgBox("光線が第1面の『サグ値が定義できない座標』に入射しようとしています。")
                    End If
                End If
                IERRAY(1) = IERR
                IERRAY(2) = 1
                Exit Sub
            End If
            R3Abs = R3
        Else
        End If
        If ASTOP = 0 Then
            ' s takes the sign of the z gap, so N always comes out non-negative while L and M
            ' flip. Example: object at the origin, Th(0) = -10, R3Abs = 0, YY = 1 gives s =
            ' -10.05, M = -0.0995 and N = 0.995.
            s = (XX - j) ^ 2 + (YY - i) ^ 2 + (DEFINI.Th(0) + R3Abs - k) ^ 2
            s = Math.Sqrt(s)
            If DEFINI.Th(0) + R3Abs - k < 0 Then s = -s
            L = (XX - j) / s
            M = (YY - i) / s
            N = (DEFINI.Th(0) + R3Abs - k) / s
        Else
            ' With ASTOP nonzero the ray aims at a plane EntPupil beyond Th(0). Telecentric
            ' incidence or a chief-ray call keeps the raw aim point; otherwise it is offset by
            ' PlaneYeCt/PlaneXeCt.
            R3Abs0 = EntPupil
            If IncidentTelecen = 1 Then
            Else
                If RayInterFace = 0 Then
                    If Math.Abs(DEFINI.Th(0)) < 100000000.0 Then
                        YY = YrVal + PlaneYeCt
                        XX = XrVal + PlaneXeCt
                        If DEFINI.Th(0) + EntPupil < 0 Then
                            YY = YrVal + PlaneYeCt
                            XX = XrVal + PlaneXeCt
                        End If
                    Else
                        YY = Yr + PlaneYeCt
                        XX = Xr + PlaneXeCt
                    End If
                End If
            End If
            s = (XX - j) ^ 2 + (YY - i) ^ 2 + (DEFINI.Th(0) + R3Abs0) ^ 2
            s = Math.Sqrt(s)
            If DEFINI.Th(0) + R3Abs0 < 0 Then s = -s
            L = (XX - j) / s
            M = (YY - i) / s
            N = (DEFINI.Th(0) + R3Abs0) / s
            ' SKEWEP carries the ray from the pupil plane onto surface 1. Its output point (UAV,
            ' SV, PV) becomes the start point for the surface loop.
            SKEWEP(IW, 1, L, M, N, XX, YY, R3Abs, CXX, CYY, CZZ, LD, MD, ND, UAV, SV, PV, IERR)
            XX = UAV 'Udash
            YY = SV  'Vdash
            R3Abs = PV  'PHI2
            If IERR <> 0 Then
                IERRAY(1) = IERR
                IERRAY(2) = 1
                Exit Sub
            End If
        End If
        '
        ' Get Angle of Incidence (T1 ,T2)
        TDEG1 = Math.Atan(L / N) * 180 / Pai
        TDEG2 = Math.Atan(M / N) * 180 / Pai
        If N < 0 Then
            If L >= 0 Then
                TDEG1 = 180 + TDEG1
            End If
            If L < 0 Then
                TDEG1 = TDEG1 - 180
            End If
            If M >= 0 Then
                TDEG2 = 180 + TDEG2
            End If
            If M < 0 Then
                TDEG2 = TDEG2 - 180
            End If
        End If
        ' Row 0 holds the object point in Y, X, Z order (FY first) and the launch direction
        ' cosines in columns 10 to 12.
        Ray(0, 1) = i
        Ray(0, 2) = j
        Ray(0, 3) = k
        Ray(0, 4) = TDEG2
        Ray(0, 5) = TDEG1
        Ray(0, 7) = ArcCos(N) * 180 / Pai
        Ray(0, 8) = ArcCos(N) * 180 / Pai
        Ray(0, 9) = Math.Sqrt(i * i + j * j)
        Ray(0, 10) = M
        Ray(0, 11) = L
        Ray(0, 12) = N
        ThSave = DEFINI.Th(DEFINI.Msurf - 1)
        ' The last traced gap is extended by the final thickness plus DefocusZ. Example: 50 + 2 +
        ' 0.1 gives 52.1 for the trace only.
        DEFINI.Th(DEFINI.Msurf - 1) += DEFINI.Th(DEFINI.Msurf) + DefocusZ
        For II = 1 To DEFINI.Msurf
            ' SKEW returns the intersection (XX, YY, R3Abs), the surface normal (CXX, CYY, CZZ),
            ' the refracted direction (LD, MD, ND) and the start point for the next surface (UAV,
            ' SV, PV).
            SKEW(IW, II, L, M, N, XX, YY, R3Abs, CXX, CYY, CZZ, LD, MD, ND, UAV, SV, PV, IERR)
            Ray(II, 1) = YY
            Ray(II, 2) = XX
            Ray(II, 3) = R3Abs
            RRR = Math.Sqrt(YY * YY + XX * XX)
            If IAOCHK = 0 Then
            Else
                '   Check clear aperture and obscuration
                If CaObOffFlag = 1 Then GoTo 2000
                If DEFINI.IClap(II) = 0 Then GoTo 1000
                If RRR <= DEFINI.Clap(II) + 0.00000001 Then GoTo 1000
                IERR = 6
                GoTo 9000
1000:
                If DEFINI.COBS(II) <= 0 Then GoTo 2000
                If RRR > DEFINI.COBS(II) - 0.00000001 Then GoTo 2000

                IERR = 7
                GoTo 9000
            End If
2000:
            ' DO THE FOLLOWING NO MATTER WHAT THE VALUE OF IAOCHK IS
            '
            If IERR = 4 Then GoTo 9000
            TDEG1 = Math.Atan(LD / ND) * 180 / Pai
            TDEG2 = Math.Atan(MD / ND) * 180 / Pai
            If ND >= 0 Then
            Else
                If LD >= 0 Then
                    TDEG1 = 180 + TDEG1
                End If
                If LD < 0 Then
                    TDEG1 = TDEG1 - 180
                End If
                If MD >= 0 Then
                    TDEG2 = 180 + TDEG2
                End If
                If MD < 0 Then
                    TDEG2 = TDEG2 - 180
                End If
            End If
2050:
            TDEG = ArcCos(ND) * 180.0 / Pai
            ' This is the spherical cosine between the incoming ray and the surface normal. Off
            ' the vertex (lr ≥ 1e-8) on a conic or aspheric surface, the normalized dot product
            ' with SKEW's normal replaces it. A zero-length normal gives code 4.
            Input1 = (-XX * L - YY * M) * DEFINI.cv(II) + (1 - R3Abs * DEFINI.cv(II)) * N
            lr = XX * XX + YY * YY
            If lr < 0.00000001 Then
            Else
                If DEFINI.Conic(II) <> 0 Or DEFINI.ASPV(II, 1) <> 0 Or DEFINI.ASPV(II, 2) <> 0 Or DEFINI.ASPV(II, 3) <> 0 Or DEFINI.ASPV(II, 4) <> 0 Then
                    Input2 = CXX * CXX + CYY * CYY + CZZ * CZZ
                    If Input2 <= 0 Then
                        IERR = 4
                        GoTo 9000 ' Error return till we have another solution
                    End If
                    Input1 = (L * CXX + M * CYY + N * CZZ) / Math.Sqrt(CXX * CXX + CYY * CYY + CZZ * CZZ)
                End If
            End If
2055:
            ' Clamped so that rounding cannot push ArcCos outside its domain.
            If Input1 > 1 Then Input1 = 1
            If Input1 < -1 Then Input1 = -1

            CA = ArcCos(Input1) * 180.0 / Pai
            If II > 0 And IERR = 0 Then
                ' For surfaces flagged conic or aspheric, the normal is rebuilt from the slopes
                ' dz/dx (CC) and dz/dy (AM). These are the conic sag derivative plus the
                ' derivatives of ASPV(1..4) terms in r^4, r^6, r^8 and r^10. Here AL is recomputed
                ' from that normal.
                AL = -L * XX * DEFINI.cv(II) - M * YY * DEFINI.cv(II) - N * (R3Abs * DEFINI.cv(II) - 1)
                If DEFINI.Conic(II) <> 0 Or DEFINI.IASPV(II) <> 0 Then
                    lr = XX * XX + YY * YY
                    CC = 1 - DEFINI.cv(II) * DEFINI.cv(II) * (DEFINI.Conic(II) + 1) * lr
                    CC = Math.Sqrt(CC)
                    CC = DEFINI.cv(II) * XX / CC
                    CC = CC + 2 * XX * (2 * DEFINI.ASPV(II, 1) * lr)
                    CC = CC + 2 * XX * (3 * DEFINI.ASPV(II, 2) * lr ^ 2)
                    CC = CC + 2 * XX * (4 * DEFINI.ASPV(II, 3) * lr ^ 3)
                    CC = CC + 2 * XX * (5 * DEFINI.ASPV(II, 4) * lr ^ 4)

                    AM = 1 - DEFINI.cv(II) * DEFINI.cv(II) * (DEFINI.Conic(II) + 1) * (XX * XX + YY * YY)
                    AM = Math.Sqrt(AM)
                    AM = DEFINI.cv(II) * YY / AM
                    AM = AM + 2 * YY * (2 * DEFINI.ASPV(II, 1) * lr)

                    AM = AM + 2 * YY * (3 * DEFINI.ASPV(II, 2) * lr ^ 2)

                    AM = AM + 2 * YY * (4 * DEFINI.ASPV(II, 3) * lr ^ 3)

                    AM = AM + 2 * YY * (5 * DEFINI.ASPV(II, 4) * lr ^ 4)

                    AN = Math.Sqrt(CC * CC + AM * AM + 1)
                    SL = -CC / AN
                    SM = -AM / AN
                    SN = 1 / AN
                    AL = L * SL + M * SM + N * SN
                End If
                If AL > 1 Then AL = 1
                If AL < -1 Then AL = -1
                IncAng = ArcCos(AL) * 180.0 / Pai
                ' The refraction cosine follows Snell's law with column 1 of Rn, not IW. Its sign
                ' is the product of the signs of both indices and of AL. Example: n 1.5 into 1.0
                ' with AL = 0.5 gives CQ = 1 - 2.25 * 0.75 = -0.6875, so code 4.
                SignF = DEFINI.Rn(II - 1, 1) / Math.Abs(DEFINI.Rn(II - 1, 1)) * DEFINI.Rn(II, 1) / Math.Abs(DEFINI.Rn(II, 1)) * AL / Math.Abs(AL)
                CQ = 1 - DEFINI.Rn(II - 1, 1) * DEFINI.Rn(II - 1, 1) / (DEFINI.Rn(II, 1) * DEFINI.Rn(II, 1)) * (1 - AL * AL)
                If CQ < 0 Then
                    IERR = 4
                    GoTo 9000
                End If
                CQ = Math.Sqrt(CQ)
                ALB = SignF * CQ
                If ALB > 1 Then ALB = 1
                If ALB < -1 Then ALB = -1
                RefAng = ArcCos(ALB) * 180.0 / Pai
            End If

            ' IncAng and RefAng keep the previous surface's values when IERR is nonzero. Column 6
            ' is zeroed here and filled by the path-length loop below.
            Ray(II, 4) = TDEG2
            Ray(II, 5) = TDEG1
            Ray(II, 6) = 0
            Ray(II, 7) = CA
            Ray(II, 8) = RRR
            Ray(II, 9) = TDEG
            Ray(II, 10) = MD
            Ray(II, 11) = LD
            Ray(II, 12) = ND
            Ray(II, 13) = IncAng
            Ray(II, 14) = RefAng
            ' On the last surface no next-start row is written, so II stays equal to Msurf.
            If II = DEFINI.Msurf Then Exit For
            ' The next row is seeded with the transferred point, z raised by Th(II+1). If IERR
            ' stops the loop here, this seeded point is the end of the last summed segment.
            Ray(II + 1, 1) = SV
            Ray(II + 1, 2) = UAV
            Ray(II + 1, 3) = PV + DEFINI.Th(II + 1)
            If IERR <> 0 Then Exit For
            XX = UAV
            YY = SV
            R3Abs = PV
            L = LD
            M = MD
            N = ND
        Next
9000:
        ' JJ is the last surface reached, counting the next one for code 1. ICNT = JJ - 1 selects
        ' the segments that are summed. Example: a clean trace with Msurf = 5 sums segments 0 to
        ' 4.
        JJ = II
        If IERR = 1 Then JJ = II + 1
        IERRAY(1) = IERR
        IERRAY(2) = JJ
        Dim Veriety02, CosineVeriety02 As Double
        Veriety02 = DEFINI.Th(0)
        ' This is the distance from the object point to the axial point at z = Th(0). It is
        ' subtracted from the first segment so that row 0 stores only the excess.
        CosineVeriety02 = Math.Sqrt(FY * FY + FX * FX + (Veriety02 - FZ) * (Veriety02 - FZ))
        ' At or beyond the 1e8 threshold, the first segment starts at the foot of the
        ' perpendicular from the origin to the line y = CoefYa*z + CoefYb through the surface-1
        ' point. Example: CoefYa = 1 and CoefYb = 2 give ModifPz = -1 and ModifPy = 1.
        If Math.Abs(DEFINI.Th(0)) >= 100000000.0 Then
            YY = Ray(1, 1)
            XX = Ray(1, 2)
            SAGZ(1, YY, XX, ZSAVE, IERR)
            CoefYb = YY - CoefYa * ZSAVE
            CoefXb = XX - CoefXa * ZSAVE
            If CoefYa <> 0 Then
                DCoefYaDfd = -1 / CoefYa
                ModifPz = -CoefYb / (CoefYa - DCoefYaDfd)
                ModifPy = CoefYa * ModifPz + CoefYb
            Else
                ModifPz = 0
                ModifPy = CoefYa * ModifPz + CoefYb
            End If
            If CoefXa <> 0 Then
                ModifPx = CoefXa * ModifPz + CoefXb
            Else
                ModifPx = CoefXa * ModifPz + CoefXb
            End If
        End If
        ICNT = JJ - 1
        OPLttl = 0
        Dim VariteyF, CosineVarietyF As Double
        ' Each segment runs from row AY, moved into the frame of surface AY+1 (z minus Th(AY),
        ' then the decenter or CTILT), to row AY+1. Its length is scaled by |Rn(AY, IW)|.
        For II = 0 To ICNT
            AY = II
            XP = Ray(AY, 2)
            YP = Ray(AY, 1)
            ZP = Ray(AY, 3) - DEFINI.Th(AY)
            y1 = XP : y2 = YP : y3 = ZP
            If DEFINI.ITILT(AY + 1) = 0 Then
                y1 = XP - DEFINI.DEC(AY + 1, 2)
                y2 = YP - DEFINI.DEC(AY + 1, 1)
            End If
            If DEFINI.ITILT(AY + 1) <> 0 Then
                CTILT(AY + 1, AAAAAZZ, GGGGGGY, GGGGGGX, XP, YP, ZP, CCCCCCZ, AAAAAYY, AAAAAXX, y1, y2, y3)
            End If
            If AY = 0 And Math.Abs(DEFINI.Th(0)) < 100000000.0 Then
                VariteyF = Ray(AY + 1, 3) - y3
                CosineVarietyF = (Ray(AY + 1, 2) - y1) ^ 2 + (Ray(AY + 1, 1) - y2) ^ 2 + VariteyF ^ 2
                CosineVarietyF = Math.Sqrt(CosineVarietyF) * Math.Abs(DEFINI.Rn(AY, IW))
                If VariteyF < 0 Then CosineVarietyF = -CosineVarietyF
                Ray(AY, 6) = CosineVarietyF - CosineVeriety02
                If DEFINI.Th(0) < 0 Then
                    CosineVarietyF = -Ray(AY, 6)
                End If
            Else
                If AY = 0 And Math.Abs(DEFINI.Th(0)) >= 100000000.0 Then
                    VariteyF = Ray(AY + 1, 3) - ModifPz
                    If CoefYa = 0 Then
                        CosineVarietyF = VariteyF ^ 2
                    Else
                        CosineVarietyF = (Ray(AY + 1, 2) - ModifPx) ^ 2 + (Ray(AY + 1, 1) - ModifPy) ^ 2 + VariteyF ^ 2
                    End If
                    CosineVarietyF = Math.Sqrt(CosineVarietyF) * Math.Abs(DEFINI.Rn(AY, IW))
                    If VariteyF < 0 Then CosineVarietyF = -CosineVarietyF
                    Ray(AY, 6) = CosineVarietyF
                    If DEFINI.Th(0) < 0 Then
                        CosineVarietyF = -CosineVarietyF
                    End If
                Else
                    VariteyF = Ray(AY + 1, 3) - y3
                    CosineVarietyF = (Ray(AY + 1, 2) - y1) ^ 2 + (Ray(AY + 1, 1) - y2) ^ 2 + VariteyF ^ 2
                    CosineVarietyF = Math.Sqrt(CosineVarietyF) * Math.Abs(DEFINI.Rn(AY, IW))
                    ' A segment is negative when its z gap and its index have opposite signs.
                    ' Example: VariteyF = -3 with Rn = -1 stays positive.
                    If AY < DEFINI.Msurf - 1 Then
                        If VariteyF < 0 And DEFINI.Rn(AY, IW) > 0 Then CosineVarietyF = -CosineVarietyF
                        If VariteyF > 0 And DEFINI.Rn(AY, IW) < 0 Then CosineVarietyF = -CosineVarietyF
                    End If
                    If AY = DEFINI.Msurf - 1 Then
                        If VariteyF < 0 And DEFINI.Rn(AY, IW) > 0 Then CosineVarietyF = -CosineVarietyF
                        If VariteyF > 0 And DEFINI.Rn(AY, IW) < 0 Then CosineVarietyF = -CosineVarietyF
                    End If
                    Ray(AY, 6) = CosineVarietyF
                End If
            End If
            OPLttl += Ray(AY, 6)
        Next
        ' With error code 1 or 2, the last segment is zeroed in Ray but remains in OPLttl.
        If IERRAY(1) >= 1 And IERRAY(1) <= 2 Then
            Ray(ICNT, 6) = 0
        End If

        ' The last row gets no segment. Column 7 is overwritten with the final exit angle taken
        ' from ND.
        Ray(DEFINI.Msurf, 6) = 0.0
        Ray(DEFINI.Msurf, 7) = ArcCos(ND) * 180.0 / Pai

        If MemoSave = 1 Then
            ' Columns 7 and 8 receive the incidence and refraction angles, and column 9 the
            ' radius, so this layout differs from Ray's.
            For JJ = 0 To DEFINI.Msurf
                DEFINI.DataMemory(JJ, 0) = Ray(JJ, 0)
                DEFINI.DataMemory(JJ, 1) = Ray(JJ, 1)
                DEFINI.DataMemory(JJ, 2) = Ray(JJ, 2)
                DEFINI.DataMemory(JJ, 3) = Ray(JJ, 3)
                DEFINI.DataMemory(JJ, 4) = Ray(JJ, 4)
                DEFINI.DataMemory(JJ, 5) = Ray(JJ, 5)
                DEFINI.DataMemory(JJ, 6) = Ray(JJ, 6)
                DEFINI.DataMemory(JJ, 7) = Ray(JJ, 13)
                DEFINI.DataMemory(JJ, 8) = Ray(JJ, 14)
                DEFINI.DataMemory(JJ, 9) = Ray(JJ, 8)
                DEFINI.DataMemory(JJ, 10) = Ray(JJ, 10)
                DEFINI.DataMemory(JJ, 11) = Ray(JJ, 11)
                DEFINI.DataMemory(JJ, 12) = Ray(JJ, 12)
            Next
        End If
        ' Written after the copy, so the total survives even when MemoSave is off and overrides
        ' the zero in Ray(Msurf, 6).
        DEFINI.DataMemory(DEFINI.Msurf, 6) = OPLttl

        ' With TADexist set, the call returns after the path sum without chief or OPD work.
        If DEFINI.TADexist <> 0 Then
            DEFINI.Th(DEFINI.Msurf - 1) = ThSave
            Exit Sub
        End If
        ' The chief ray's path length is extended by the reference-sphere radius that
        ' IRefSphereImgPos selects: 0 EX, 1 LX, otherwise FX. Its OPD is zero by definition.
        If RayInterFace = 1 Then
            ' Obtain ChiefRay value and assign it to a focal point
            ChiefYa = Math.Tan(Ray(DEFINI.Msurf - 1, 4) * Pai / 180.0)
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
                OPLchief = OPLttl + SphereEX
            ElseIf IRefSphereImgPos = 1 Then
                OPLchief = OPLttl + SphereLX
            Else
                OPLchief = OPLttl + SphereFX
            End If
            OPDval = 0
        End If
        ' Create the straigt line to the focal image point
        If RayInterFace <> 1 Then
            ' Heights are shifted by -ChiefYb so that the temporary system is centred on the chief
            ' image point. The temporary system is a flat at the last gap minus the sag, a flat at
            ' the reference radius (signed like Th(Msurf-1)), and a sphere of curvature -1/R, all
            ' with index 1.
            YY = Ray(DEFINI.Msurf, 1) - ChiefYb
            XX = Ray(DEFINI.Msurf, 2)
            R3Abs = Ray(DEFINI.Msurf, 3)
            M = Ray(DEFINI.Msurf - 1, 10)
            L = Ray(DEFINI.Msurf - 1, 11)
            N = Ray(DEFINI.Msurf - 1, 12)
            DEFINI.CvTemp(0) = 0
            Dim SAGZP, CTemp2, SAGZQ As Double
            SAGZP = Ray(DEFINI.Msurf - 1, 1)
            CTemp2 = Ray(DEFINI.Msurf - 1, 2)
            SAGZ(DEFINI.Msurf - 1, SAGZP, CTemp2, SAGZQ, IERR)
            DEFINI.ThTemp(0) = DEFINI.Th(DEFINI.Msurf - 1) - SAGZQ
            DEFINI.CvTemp(1) = 0
            DEFINI.CvTemp(2) = 0
            If IRefSphereImgPos = 0 Then
                DEFINI.ThTemp(1) = SphereEX
                If DEFINI.Th(DEFINI.Msurf - 1) < 0 Then DEFINI.ThTemp(1) = -DEFINI.ThTemp(1)
                If SphereEX <> 0 Then DEFINI.CvTemp(2) = -1 / SphereEX
                DEFINI.ThTemp(2) = -SphereEX
            ElseIf IRefSphereImgPos = 1 Then
                DEFINI.ThTemp(1) = SphereLX
                If DEFINI.Th(DEFINI.Msurf - 1) < 0 Then DEFINI.ThTemp(1) = -DEFINI.ThTemp(1)
                If SphereLX <> 0 Then DEFINI.CvTemp(2) = -1 / SphereLX
                DEFINI.ThTemp(2) = -SphereLX
            Else
                DEFINI.ThTemp(1) = SphereFX
                If DEFINI.Th(DEFINI.Msurf - 1) < 0 Then DEFINI.ThTemp(1) = -DEFINI.ThTemp(1)
                If SphereFX <> 0 Then DEFINI.CvTemp(2) = -1 / SphereFX
                DEFINI.ThTemp(2) = -SphereFX
            End If
            For II = 1 To 5
                DEFINI.RnTemp(0, II) = 1
                DEFINI.RnTemp(1, II) = 1
                DEFINI.RnTemp(2, II) = 1
            Next
            AX = 1
            ' On failure, ImageOpdError = 90 and OPDval keeps its previous value.
            SKEWXP(IW, AX, L, M, N, XX, YY, R3Abs, CXX, CYY, CZZ, LD, MD, ND, UAV, SV, PV, IERR)
            If IERR <> 0 Then
                ImageOpdError = 90
                DEFINI.Th(DEFINI.Msurf - 1) = ThSave
                Exit Sub
            End If
            UAV = UAV
            SV = SV + ChiefYb
            If DEFINI.ThTemp(1) < 0 Then
                PV = PV + SphereImR
            Else
                PV = PV + SphereImR
            End If
            Dim SAGZP01, CTemp2_01, SAGZQ01 As Double
            SAGZP01 = Ray(DEFINI.Msurf - 1, 1)
            CTemp2_01 = Ray(DEFINI.Msurf - 1, 2)
            SAGZ(DEFINI.Msurf - 1, SAGZP01, CTemp2_01, SAGZQ01, IERR)
            Dim ThTemp0 As Double = -DEFINI.Th(DEFINI.Msurf - 1) + SAGZQ01
            ' This is the signed distance from the ray point on surface Msurf-1 to the point on
            ' the reference sphere. It replaces that last segment in OPLarbit.
            Dim TotalLength As Double = (SV - SAGZP01) ^ 2 + (UAV - CTemp2_01) ^ 2 + (PV - ThTemp0) ^ 2
            TotalLength = Math.Sqrt(TotalLength)
            Dim MathTemp As Double = PV - ThTemp0
            If MathTemp < 0 Then
                TotalLength = -TotalLength
            End If
            OPLarbit = OPLttl - Ray(DEFINI.Msurf - 1, 6) + (TotalLength)

            ' The axial pupil ray is pinned to OPLchief so that its OPD is exactly zero.
            If Yr = 0.0 And Xr = 0.0 Then
                OPLarbit = OPLchief
            End If
            ' Example: OPLchief = 100.002 and OPLarbit = 100.000 give OPDval = +0.002.
            OPDval = -(OPLarbit - OPLchief)
        End If
        If RayInterFace <> 1 Then
        End If
        DEFINI.Th(DEFINI.Msurf - 1) = ThSave
        Exit Sub

        ' The following is error process.

ErrorHandler:

        ' The thickness is restored first, then file number 9 is closed and a language-dependent
        ' message is shown. Error 76 gets its own path-not-found text.
        DEFINI.Th(DEFINI.Msurf - 1) = ThSave

        FileClose(9)
        If Language = "ENG" Then
            If Err.Number = 76 Then
                MsgBox("File Path not found - (ComAnalysis.TSKEW_OpdForVirtualSys) " & vbCrLf & ErrMsg, MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("Unexpected Srror--(ComAnalysis.TSKEW_OpdForVirtualSys) ", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        Else
            If Err.Number = 76 Then
                MsgBox("パスが見つかりません。--(ComAnalysis.TSKEW_OpdForVirtualSys) " & vbCrLf & ErrMsg, MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("予期しないエラーが発生しました--(ComAnalysis.TSKEW_OpdForVirtualSys)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        End If
    End Sub
End Module
