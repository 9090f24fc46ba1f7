' Traces one ray from an object point through a chosen point on the first surface and, alongside
' the trace, carries two focal distances surface by surface; DGMN ends up in SFS and LASTIF in
' TFS. SAGZ fixes the start point and SKEW advances the ray one surface at a time. A spherical or
' non-spherical branch then computes the power that updates both distances. Results go out through
' module state (EFA, xIMG, yIMG, TFS, SFS, IERRAY), and CTILT re-expresses them when the last
' surface is tilted. Option Strict Off lets the Object parameters take part in arithmetic.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Module ComAnalysis

    Public Sub PRAYT(ByRef IW As Object, ByRef IPFS As Object, ByRef IAOCHK As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Yr As Object, ByRef Xr As Object, ByRef MemoSave As Object)
        Dim YO, XO, ZO, K As Double
        Dim PAI, CAPN, CAPM As Double
        Dim M, N, RRN, SAG, D As Double
        Dim EN, EM, EL, ENP, EMP, ELP As Double
        Dim XP, YP, RRNP, CXPS, CYPS, CZPS As Double
        Dim DGMN, LASTIF, LL, RBCTCH, SPCCHK, SPSCHK, SMALL, RDCTCH As Double
        Dim A, A1, A2, A3, SNU, CSU, RR, DEX, PWR1, PWR2 As Double
        Dim ATILT, BTILT, TTILT, CXTILT, CYTILT, CZTILT, BXTILT, BYTILT, BZTILT As Double
        Dim XIMJ, YIMJ, ZIMJ As Double
        Dim PMAP, INDEX, KTIND, I, KZANGL, KERR As Short

        PAI = PAIU
        CAPN = 1.0
        CAPM = 1.0

        ' Cleared so that a successful trace reports zero; only RayFailed sets them.
        IERRAY(1) = 0
        IERRAY(2) = 0

        YO = CAPN * FY
        XO = CAPN * FX
        ZO = CAPN * FZ

        N = CAPM * Xr
        M = CAPM * Yr

        ' A nonzero D means the sag could not be found at (N, M), so the sub returns with no
        ' result updated.
        Call SAGZ(1, M, N, SAG, D)
        If D <> 0 Then
            If Language = "ENG" Then MsgBox("Invalid aperture size for the 1st surface. SAG value not calculated.") Else MsgBox("第1面の有効半径が不適切です。")
            Exit Sub
        End If

        '////////////////////// Initial Ray Direction /////
        RRN = SAG
        ' K is the straight distance from the object point to that first-surface point. It is
        ' negated when Th(0)+RRN is negative so the ray keeps heading toward +z: with ZO = 0 and
        ' Th(0)+RRN = -10, K = -10 and EL = 1.
        K = (N - XO) ^ 2 + (M - YO) ^ 2 + (Th(0) + RRN - ZO) ^ 2
        K = System.Math.Sqrt(K)
        If (Th(0) + RRN) < 0 Then
            K = -K
        End If

        EN = (N - XO) / K
        EM = (M - YO) / K
        EL = (Th(0) + RRN - ZO) / K

        ' PMAP selects the index column: IPFS when nonzero, else IW.
        PMAP = IW
        If (IPFS <> 0) Then
            PMAP = IPFS
        End If

        DGMN = 0.0

        ' Counts the leading surfaces whose index does not change and sums their Ray(.,6). If no
        ' change is found, INDEX ends at Msurf, so KTIND = Msurf-1 and no surface updates the
        ' focus distances.
        For INDEX = 1 To Msurf - 1
            If (Rn(INDEX, PMAP) <> Rn(INDEX + 1, PMAP)) Then
                Exit For
            End If
            DGMN = DGMN + Ray(INDEX, 6)
        Next INDEX

        KTIND = INDEX - 1
        ' The starting distance for both foci is negative: minus K plus the summed gaps divided by
        ' Rn(0).
        DGMN = -(K + DGMN / Rn(0, PMAP))
        LASTIF = DGMN

        For INDEX = 1 To Msurf - 1
            ' SKEW returns the new point, the refracted direction cosines and the normal
            ' components CXPS..CZPS; a nonzero D aborts the trace.
            SKEW(IW, INDEX, EN, EM, EL, N, M, RRN, CXPS, CYPS, CZPS, ENP, EMP, ELP, XP, YP, RRNP, D)
            If (D <> 0) Then
                GoTo RayFailed
            End If

            ' Leading surfaces still move the ray state at NextSurface but leave DGMN and LASTIF
            ' as they are.
            If (INDEX <= KTIND) Then
                GoTo NextSurface
            End If

            ' Within 1E-08 of the axis (squared height), the empty branch falls through to the
            ' spherical formulas even for conic or aspheric surfaces.
            LL = N * N + M * M
            If (LL < 1.0E-08) Then
            ElseIf (Conic((INDEX + 1)) <> 0.0) Or (ASPV((INDEX + 1), 1) <> 0.0) Or (ASPV((INDEX + 1), 2) <> 0.0) Or (ASPV((INDEX + 1), 3) <> 0.0) Or (ASPV((INDEX + 1), 4) <> 0.0) Then
                GoTo NonSpherical
            End If

            ' Cosines of incidence and refraction against the sphere normal of curvature
            ' cv(INDEX+1), negated when the ray runs toward -z.
            A1 = ((-N * EN - M * EM) * cv(INDEX + 1) + (1 - RRN * cv(INDEX + 1)) * EL)
            A2 = ((-N * ENP - M * EMP) * cv(INDEX + 1) + (1 - RRN * cv(INDEX + 1)) * ELP)

            If (EL < 0.0) Then
                A1 = -A1
            End If
            If (ELP < 0.0) Then
                A2 = -A2
            End If

            ' Curvature times (n' cos I' - n cos I), shared by both focus updates.
            RBCTCH = cv(INDEX + 1) * (Rn(INDEX + 1, PMAP) * A2 - Rn(INDEX, PMAP) * A1)
            ' A zero distance is not divided into; that focus distance becomes 0.
            If (DGMN <> 0) Then
                SPCCHK = Rn(INDEX + 1, PMAP) / (Rn(INDEX, PMAP) / DGMN + RBCTCH)
            Else
                SPCCHK = 0.0
            End If

            If (LASTIF <> 0) Then
                ' The LASTIF update weights each index by its squared cosine.
                SPSCHK = Rn(INDEX + 1, PMAP) * A2 ^ 2 / (Rn(INDEX, PMAP) * A1 ^ 2 / LASTIF + RBCTCH)
            Else
                SPSCHK = 0.0
            End If

            GoTo Transfer

            '-----------------------------------------------------------NON-SPHERICAL SURFACE
NonSpherical:
            ' The normal from SKEW is normalised, and the dot products give the two cosines.
            SMALL = System.Math.Sqrt(CXPS * CXPS + CYPS * CYPS + CZPS * CZPS)
            A1 = (EN * CXPS + EM * CYPS + EL * CZPS) / SMALL
            A2 = (ENP * CXPS + EMP * CYPS + ELP * CZPS) / SMALL
            ' Sine and cosine of the normal's tilt in the y-z plane.
            SNU = (-CYPS) / System.Math.Sqrt(CYPS * CYPS + CZPS * CZPS)
            CSU = CZPS / System.Math.Sqrt(CYPS * CYPS + CZPS * CZPS)

            A = cv(INDEX + 1)
            ' PWR1 uses cv near the y axis (|M| <= 1E-05) and SNU/M otherwise.
            If (System.Math.Abs(M) <= (1.0E-05)) Then
            Else
                A = SNU / M
            End If

            RR = N * N + M * M
            ' DEX combines the conic term with ASPV coefficients 1 to 4; scaled by CSU^3, it gives
            ' the curvature for PWR2.
            DEX = cv(INDEX + 1) * (1.0 - (Conic((INDEX + 1)) + 1.0) * cv(INDEX + 1) ^ 2 * N * N) _
            / System.Math.Sqrt((1.0 - (Conic((INDEX + 1)) + 1.0) * cv(INDEX + 1) ^ 2 * RR) ^ 3) _
            + 4.0 * ASPV((INDEX + 1), 1) * (RR + 2.0 * M ^ 2) _
            + 6.0 * ASPV((INDEX + 1), 2) * (RR * (RR + 4.0 * M ^ 2)) _
            + 8.0 * ASPV((INDEX + 1), 3) * (RR ^ 2 * (RR + 6.0 * M ^ 2)) _
            + 10.0 * ASPV((INDEX + 1), 4) * (RR ^ 3 * (RR + 8.0 * M ^ 2))

            A3 = DEX * (CSU ^ 3)

            PWR1 = A * (Rn(INDEX + 1, PMAP) * A2 - Rn(INDEX, PMAP) * A1)
            PWR2 = A3 * (Rn(INDEX + 1, PMAP) * A2 - Rn(INDEX, PMAP) * A1)

            If (DGMN <> 0) Then
                SPCCHK = Rn(INDEX + 1, PMAP) / (Rn(INDEX, PMAP) / DGMN + PWR1)
            Else
                SPCCHK = 0.0
            End If

            If (LASTIF <> 0) Then
                SPSCHK = Rn(INDEX + 1, PMAP) * A2 ^ 2 / (Rn(INDEX, PMAP) * A1 ^ 2 / LASTIF + PWR2)
            Else
                SPSCHK = 0.0
            End If
Transfer:
            ' The gap divided by the absolute following index is taken from both distances before
            ' the next surface.
            RDCTCH = Ray(INDEX, 6) / System.Math.Abs(Rn(INDEX + 1, PMAP))
            DGMN = SPCCHK - RDCTCH
            LASTIF = SPSCHK - RDCTCH
NextSurface:
            ' Reached on every path, so the next surface starts from this surface's ray.
            N = XP
            M = YP
            RRN = RRNP
            EN = ENP
            EM = EMP
            EL = ELP

        Next INDEX

        EN = ENP
        EM = EMP
        EL = ELP
        EFA = ArcCos((Th(0) + SAG - ZO) / K) * 180.0 / PAI
        ' ArcCos gives 0 to 180. When Th(0)+SAG is negative, EFA is moved by 180: for example, 150
        ' becomes -30 and 0 becomes 180.
        If ((Th(0) + SAG) >= 0) Then
        Else
            ATILT = EFA
            If (ATILT > 0) Then
                EFA = EFA - 180
            End If
            If (ATILT <= 0) Then
                EFA = EFA + 180
            End If
        End If

        yIMG = YP
        xIMG = XP

        ' Final distances are scaled by the z direction cosine.
        TFS = LASTIF * EL
        SFS = DGMN * EL

        If (ITILT(Msurf) <> 0) Then
            KZANGL = Msurf
            ' Point at distance SPSCHK along the final ray, using Ray columns 2, 1 and 3 as x, y,
            ' z, with z relative to Th(Msurf). This is before the last gap subtraction, unlike
            ' LASTIF.
            XIMJ = Ray(KZANGL - 1, 2) + SPSCHK * ENP
            YIMJ = Ray(KZANGL - 1, 1) + SPSCHK * EMP
            ZIMJ = Ray(KZANGL - 1, 3) + SPSCHK * ELP - Th(Msurf)

            CTILT(KZANGL, ATILT, BTILT, TTILT, XIMJ, YIMJ, ZIMJ, CZTILT, CYTILT, CXTILT, BZTILT, BYTILT, BXTILT)
            TFS = BXTILT
            XIMJ = Ray(KZANGL - 1, 2) + SPCCHK * ENP
            YIMJ = Ray(KZANGL - 1, 1) + SPCCHK * EMP
            ZIMJ = Ray(KZANGL - 1, 3) + SPCCHK * ELP - Th(Msurf)

            KZANGL = Msurf
            CTILT(KZANGL, ATILT, BTILT, TTILT, XIMJ, YIMJ, ZIMJ, CZTILT, CYTILT, CXTILT, BZTILT, BYTILT, BXTILT)

            SFS = BXTILT
        End If

        If (MemoSave = 1) Then
            ' Columns 0 to 6 copy straight across; columns 7 and 8 take Ray 13 and 14, and column
            ' 9 takes Ray 8.
            For I = 0 To Msurf
                DataMemory(I, 0) = Ray(I, 0)
                DataMemory(I, 1) = Ray(I, 1)
                DataMemory(I, 2) = Ray(I, 2)
                DataMemory(I, 3) = Ray(I, 3)
                DataMemory(I, 4) = Ray(I, 4)
                DataMemory(I, 5) = Ray(I, 5)
                DataMemory(I, 6) = Ray(I, 6)
                DataMemory(I, 7) = Ray(I, 13)
                DataMemory(I, 8) = Ray(I, 14)
                DataMemory(I, 9) = Ray(I, 8)
                DataMemory(I, 10) = Ray(I, 10)
                DataMemory(I, 11) = Ray(I, 11)
                DataMemory(I, 12) = Ray(I, 12)
            Next I
        End If

        Exit Sub
RayFailed:
        ' Reports INDEX as the failing surface, or INDEX+1 when D is 1.
        KERR = INDEX
        If (D = 1) Then
            KERR = INDEX + 1
        End If
        IERRAY(1) = D
        IERRAY(2) = KERR

        ' The snapshot is kept on failure too, holding whatever Ray held when the trace stopped.
        If (MemoSave = 1) Then
            For I = 0 To Msurf
                DataMemory(I, 0) = Ray(I, 0)
                DataMemory(I, 1) = Ray(I, 1)
                DataMemory(I, 2) = Ray(I, 2)
                DataMemory(I, 3) = Ray(I, 3)
                DataMemory(I, 4) = Ray(I, 4)
                DataMemory(I, 5) = Ray(I, 5)
                DataMemory(I, 6) = Ray(I, 6)
                DataMemory(I, 7) = Ray(I, 13)
                DataMemory(I, 8) = Ray(I, 14)
                DataMemory(I, 9) = Ray(I, 8)
                DataMemory(I, 10) = Ray(I, 10)
                DataMemory(I, 11) = Ray(I, 11)
                DataMemory(I, 12) = Ray(I, 12)
            Next I
        End If
    End Sub

End Module
