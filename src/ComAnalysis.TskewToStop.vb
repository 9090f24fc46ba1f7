Option Strict Off
Option Explicit On

Imports System.Math

Partial Module ComAnalysis
    'Module variable(s)

    '- FUNCTIONAL DESCRIPTION:
    'Traces a skew ray from an arbitrary point object source up to the
    'stop surface (ASTOP). The point source is given by FY, FX, FZ and
    'the ray aim point by Yr, Xr. Subroutine SKEW is called for each
    'surface, and returns the updated coordinates and direction cosines
    'of the ray. Error code and surface number are returned in IERRAY().
    Sub TSKEWstop2(ByRef IW As Object, ByRef IAOCHK As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Yr As Object, ByRef Xr As Object, ByRef MemoSave As Object, ByRef StopClap As Object, ByRef PrinFlag As Object)
        ' Same as TSKEWstop except that the surface loop ends at ASTOP, so Ray rows past the stop
        ' are not written here.
        Dim TVNA, TUNA, TWNA, XA, YA, Z4, Zr As Double
        Dim IRET, Ns As Short
        Dim ANM, ANL, ANN As Double
        Dim SFY, SFX, SFZ, AlphaAxisDeg, BetaAxisDeg, DSTOP As Double
        Dim Eolam As Double = PAIU
        Dim TV, TU, TW, AlphaImageRad As Double
        Dim IPrin As Short = CShort(PrinFlag)

        IERRAY(1) = 0
        IERRAY(2) = 0
        SFY = FY
        SFX = FX
        SFZ = FZ
        Dim SXR As Double
        Dim SYR As Double = Yr
        SXR = Xr
        Dim Zr_Renamed, TMAG, AlphaObjDeg, TMAG2, DRTU2, AlphaImageDeg As Double
        Dim NERR As Short

        ' The aim point is placed on surface 1 by taking its sag there; if that fails, no Ray row
        ' is written and the reported surface is 0, or 1 for code 1.
        SAGZ(1, SYR, SXR, Zr, IRET)
        If IRET <> 0 Then GoTo namelessLabel1

        '-- PRELIMINARY COMPUTATION OF PARAXIAL APPROXIMATION TO PUPIL RADIUS:
        Zr_Renamed = Zr
        If ASTOP = 0 Or ASTOP <> 0 Then
            DSTOP = (SXR - SFX) ^ 2 + (SYR - SFY) ^ 2 + (Th(0) + Zr_Renamed - SFZ) ^ 2
            DSTOP = Sqrt(DSTOP)
            ' The sign flip keeps TW non-negative; e.g. offsets 0, 3, -4 give DSTOP = -5, TV =
            ' -0.6, TW = 0.8.
            If (Th(0) + Zr_Renamed - SFZ) < 0 Then DSTOP = -DSTOP 'Accounts for negative object distances
            TU = (SXR - SFX) / DSTOP
            TV = (SYR - SFY) / DSTOP
            TW = (Th(0) + Zr_Renamed - SFZ) / DSTOP
        Else
            DSTOP = (SXR - SFX) ^ 2 + (SYR - SFY) ^ 2 + (Th(0) + EntPupil) ^ 2
            DSTOP = Sqrt(DSTOP)
            If (Th(0) + EntPupil) < 0 Then DSTOP = -DSTOP 'Accounts for negative object distances
            TU = (SXR - SFX) / DSTOP
            TV = (SYR - SFY) / DSTOP
            TW = (Th(0) + EntPupil) / DSTOP
        End If

        AlphaAxisDeg = (Atan(TU / TW) * 180) / Eolam
        BetaAxisDeg = (Atan(TV / TW) * 180) / Eolam
        If TW < 0 Then
            If TU >= 0 Then AlphaAxisDeg = AlphaAxisDeg + 180
            If TU < 0 Then AlphaAxisDeg = AlphaAxisDeg - 180
            If TV >= 0 Then BetaAxisDeg = BetaAxisDeg + 180
            If TV < 0 Then BetaAxisDeg = BetaAxisDeg - 180
        End If

        ' Row 0 has its own layout: column 8 repeats the axis angle of column 7, column 9 holds
        ' the source radial height, and column 6 is not set.
        Ray(0, 1) = SFY
        Ray(0, 2) = SFX
        Ray(0, 3) = SFZ
        Ray(0, 4) = BetaAxisDeg
        Ray(0, 5) = AlphaAxisDeg
        Ray(0, 7) = ArcCos(TW) * 180 / Eolam
        Ray(0, 8) = ArcCos(TW) * 180 / Eolam
        Ray(0, 9) = Sqrt(SFY * SFY + SFX * SFX)
        Ray(0, 10) = TV
        Ray(0, 11) = TU
        Ray(0, 12) = TW

        '   LOOP THROUGH THE OPTICAL SYSTEM UP TO THE STOP SURFACE:
        For Ns = 1 To ASTOP
            ' SKEW returns the intersection with surface Ns in SXR, SYR, Zr_Renamed, the surface
            ' normal in ANL, ANM, ANN, and the new cosines in TUNA, TVNA, TWNA.
            SKEW(IW, Ns, TU, TV, TW, SXR, SYR, Zr_Renamed, ANL, ANM, ANN, TUNA, TVNA, TWNA, _
                XA, YA, Z4, IRET)
            Ray(Ns, 1) = SYR
            Ray(Ns, 2) = SXR
            Ray(Ns, 3) = Zr_Renamed
            TMAG = Sqrt(SYR * SYR + SXR * SXR)

            'Test whether the ray passes through the stop aperture
            If IAOCHK = 0 Then GoTo namelessLabel4
            If Ns <> ASTOP Then GoTo namelessLabel4
            ' A positive StopClap is a clear-aperture radius, and a ray exactly on the rim passes;
            ' zero or negative StopClap switches to the central obscuration test instead.
            If StopClap <= 0.0 Then GoTo namelessLabel6
            If TMAG <= Abs(StopClap) Then GoTo namelessLabel4
            IRET = 6
            GoTo namelessLabel1
namelessLabel6:
            'Test the central obscuration
            If COBS(Ns) < 0 Then GoTo namelessLabel4
            If TMAG >= COBS(Ns) Then GoTo namelessLabel4
            IRET = 7
            GoTo namelessLabel1
namelessLabel4:
            ' Code 4 ends the trace before columns 4 to 12 of this surface are written; other
            ' nonzero codes still record this surface and stop once the next row's point is
            ' filled.
            If IRET = 4 Then GoTo namelessLabel1
            ' Adding or subtracting 180 when TWNA is negative moves the -90..90 result of Atan
            ' into the right quadrant, giving -180..180.
            AlphaAxisDeg = (Atan(TUNA / TWNA) * 180) / Eolam
            BetaAxisDeg = (Atan(TVNA / TWNA) * 180) / Eolam
            If Not (TWNA >= 0) Then
                If TUNA >= 0 Then AlphaAxisDeg = AlphaAxisDeg + 180
                If TUNA < 0 Then AlphaAxisDeg = AlphaAxisDeg - 180
                If TVNA >= 0 Then BetaAxisDeg = BetaAxisDeg + 180
                If TVNA < 0 Then BetaAxisDeg = BetaAxisDeg - 180
            End If
            AlphaObjDeg = ArcCos(TWNA) * 180.0 / Eolam
            ' Dot product of the incoming direction with the unit normal of a sphere of curvature
            ' cv(Ns+1), taken as the cosine of incidence.
            AlphaImageRad = (-SXR * TU - SYR * TV) * cv(Ns + 1) + (1 - Zr_Renamed * cv(Ns + 1)) * TW
            TMAG2 = SXR * SXR + SYR * SYR
            If TMAG2 < 0.00000001 Then GoTo 1111
            ' The normal ANL, ANM, ANN replaces the spherical one only for a conic or aspheric
            ' surface and only off axis: TMAG2 < 1E-8 means a radial height below 1E-4.
            If Not (Conic(Ns + 1) <> 0 Or ASPV(Ns + 1, 1) <> 0 Or ASPV(Ns + 1, 2) <> 0 Or ASPV(Ns + 1, 3) <> 0 Or ASPV(Ns + 1, 4) <> 0) Then GoTo 1111
            DRTU2 = ANL * ANL + ANM * ANM + ANN * ANN
            If DRTU2 = 0 Then GoTo 1111
            AlphaImageRad = (TU * ANL + TV * ANM + TW * ANN) / Sqrt(ANL * ANL + ANM * ANM + ANN * ANN)
1111:       If AlphaImageRad > 1.0 Then AlphaImageRad = 1
            If AlphaImageRad < -1.0 Then AlphaImageRad = -1
            AlphaImageDeg = ArcCos(AlphaImageRad) * 180.0 / Eolam
            Ray(Ns, 4) = BetaAxisDeg
            Ray(Ns, 5) = AlphaAxisDeg
            Ray(Ns, 6) = 0
            Ray(Ns, 7) = AlphaImageDeg
            Ray(Ns, 8) = TMAG
            Ray(Ns, 9) = AlphaObjDeg
            Ray(Ns, 10) = TVNA
            Ray(Ns, 11) = TUNA
            Ray(Ns, 12) = TWNA
            ' The last surface has no next row, so the trace leaves through the error block and
            ' reports SKEW's IRET with surface Msurf, even when IRET is 0.
            If Ns = Msurf Then GoTo namelessLabel1
            Ray(Ns + 1, 1) = YA
            Ray(Ns + 1, 2) = XA
            Ray(Ns + 1, 3) = Z4 + Th(Ns + 1)
            If IRET <> 0 Then GoTo namelessLabel1
            'Skew ray now starts from the next surface...
            SXR = XA
            SYR = YA
            Zr_Renamed = Z4
            TU = TUNA
            TV = TVNA
            TW = TWNA
        Next Ns
        Exit Sub

namelessLabel1:
        'Set the error code and the surface number where the trace stopped
        NERR = Ns
        ' Code 1 is charged to the surface after the one being traced.
        If IRET = 1 Then NERR = Ns + 1
        IERRAY(1) = IRET
        IERRAY(2) = NERR
    End Sub

    'Traces a skew ray from an arbitrary point object source through all
    'surfaces of the system, testing the stop aperture on the way.
    Sub TSKEWstop(ByRef IW As Object, ByRef IAOCHK As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Yr As Object, ByRef Xr As Object, ByRef MemoSave As Object, ByRef StopClap As Object, ByRef PrinFlag As Object)
        ' Traces every surface up to Msurf; the aperture test still applies only at ASTOP.
        Dim TVNA, TUNA, TWNA, XA, YA, Z4, Zr As Double
        Dim IRET, Ns As Short
        Dim ANM, ANL, ANN As Double
        Dim SFY, SFX, SFZ, AlphaAxisDeg, BetaAxisDeg, DSTOP As Double
        Dim Eolam As Double = PAIU
        Dim TV, TU, TW, AlphaImageRad As Double
        Dim IPrin As Short = CShort(PrinFlag)

        IERRAY(1) = 0
        IERRAY(2) = 0
        SFY = FY
        SFX = FX
        SFZ = FZ
        Dim SXR As Double
        Dim SYR As Double = Yr
        SXR = Xr
        Dim Zr_Renamed, TMAG, AlphaObjDeg, TMAG2, DRTU2, AlphaImageDeg As Double
        Dim NERR As Short

        SAGZ(1, SYR, SXR, Zr, IRET)
        If IRET <> 0 Then GoTo namelessLabel1

        '-- PRELIMINARY COMPUTATION OF PARAXIAL APPROXIMATION TO PUPIL RADIUS:
        Zr_Renamed = Zr
        If ASTOP = 0 Or ASTOP <> 0 Then
            DSTOP = (SXR - SFX) ^ 2 + (SYR - SFY) ^ 2 + (Th(0) + Zr_Renamed - SFZ) ^ 2
            DSTOP = Sqrt(DSTOP)
            ' As in TSKEWstop2, the sign flip keeps TW non-negative.
            If (Th(0) + Zr_Renamed - SFZ) < 0 Then DSTOP = -DSTOP 'Accounts for negative object distances
            TU = (SXR - SFX) / DSTOP
            TV = (SYR - SFY) / DSTOP
            TW = (Th(0) + Zr_Renamed - SFZ) / DSTOP
        Else
            DSTOP = (SXR - SFX) ^ 2 + (SYR - SFY) ^ 2 + (Th(0) + EntPupil) ^ 2
            DSTOP = Sqrt(DSTOP)
            If (Th(0) + EntPupil) < 0 Then DSTOP = -DSTOP 'Accounts for negative object distances
            TU = (SXR - SFX) / DSTOP
            TV = (SYR - SFY) / DSTOP
            TW = (Th(0) + EntPupil) / DSTOP
        End If

        AlphaAxisDeg = (Atan(TU / TW) * 180) / Eolam
        BetaAxisDeg = (Atan(TV / TW) * 180) / Eolam
        If TW < 0 Then
            If TU >= 0 Then AlphaAxisDeg = AlphaAxisDeg + 180
            If TU < 0 Then AlphaAxisDeg = AlphaAxisDeg - 180
            If TV >= 0 Then BetaAxisDeg = BetaAxisDeg + 180
            If TV < 0 Then BetaAxisDeg = BetaAxisDeg - 180
        End If

        Ray(0, 1) = SFY
        Ray(0, 2) = SFX
        Ray(0, 3) = SFZ
        Ray(0, 4) = BetaAxisDeg
        Ray(0, 5) = AlphaAxisDeg
        Ray(0, 7) = ArcCos(TW) * 180 / Eolam
        Ray(0, 8) = ArcCos(TW) * 180 / Eolam
        Ray(0, 9) = Sqrt(SFY * SFY + SFX * SFX)
        Ray(0, 10) = TV
        Ray(0, 11) = TU
        Ray(0, 12) = TW

        '   LOOP THROUGH THE OPTICAL SYSTEM OF THE SPECIFIED LENGTH Msurf:
        For Ns = 1 To Msurf
            SKEW(IW, Ns, TU, TV, TW, SXR, SYR, Zr_Renamed, ANL, ANM, ANN, TUNA, TVNA, TWNA, _
                XA, YA, Z4, IRET)
            Ray(Ns, 1) = SYR
            Ray(Ns, 2) = SXR
            Ray(Ns, 3) = Zr_Renamed
            TMAG = Sqrt(SYR * SYR + SXR * SXR)

            'Test whether the ray passes through the stop aperture
            If IAOCHK = 0 Then GoTo namelessLabel4
            If Ns <> ASTOP Then GoTo namelessLabel4
            ' Positive StopClap tests the clear aperture; otherwise the central obscuration COBS
            ' is tested.
            If StopClap <= 0.0 Then GoTo namelessLabel6
            If TMAG <= Abs(StopClap) Then GoTo namelessLabel4
            IRET = 6
            GoTo namelessLabel1
namelessLabel6:
            'Test the central obscuration
            If COBS(Ns) < 0 Then GoTo namelessLabel4
            If TMAG >= COBS(Ns) Then GoTo namelessLabel4
            IRET = 7
            GoTo namelessLabel1
namelessLabel4:
            ' Code 4 stops before this surface's angles are recorded.
            If IRET = 4 Then GoTo namelessLabel1
            AlphaAxisDeg = (Atan(TUNA / TWNA) * 180) / Eolam
            BetaAxisDeg = (Atan(TVNA / TWNA) * 180) / Eolam
            If Not (TWNA >= 0) Then
                If TUNA >= 0 Then AlphaAxisDeg = AlphaAxisDeg + 180
                If TUNA < 0 Then AlphaAxisDeg = AlphaAxisDeg - 180
                If TVNA >= 0 Then BetaAxisDeg = BetaAxisDeg + 180
                If TVNA < 0 Then BetaAxisDeg = BetaAxisDeg - 180
            End If
            AlphaObjDeg = ArcCos(TWNA) * 180.0 / Eolam
            ' Spherical cosine of incidence, replaced by the true normal for off-axis conic or
            ' aspheric surfaces.
            AlphaImageRad = (-SXR * TU - SYR * TV) * cv(Ns + 1) + (1 - Zr_Renamed * cv(Ns + 1)) * TW
            TMAG2 = SXR * SXR + SYR * SYR
            If TMAG2 < 0.00000001 Then GoTo 1111
            If Not (Conic(Ns + 1) <> 0 Or ASPV(Ns + 1, 1) <> 0 Or ASPV(Ns + 1, 2) <> 0 Or ASPV(Ns + 1, 3) <> 0 Or ASPV(Ns + 1, 4) <> 0) Then GoTo 1111
            DRTU2 = ANL * ANL + ANM * ANM + ANN * ANN
            If DRTU2 = 0 Then GoTo 1111
            AlphaImageRad = (TU * ANL + TV * ANM + TW * ANN) / Sqrt(ANL * ANL + ANM * ANM + ANN * ANN)
1111:       If AlphaImageRad > 1.0 Then AlphaImageRad = 1
            If AlphaImageRad < -1.0 Then AlphaImageRad = -1
            AlphaImageDeg = ArcCos(AlphaImageRad) * 180.0 / Eolam
            Ray(Ns, 4) = BetaAxisDeg
            Ray(Ns, 5) = AlphaAxisDeg
            Ray(Ns, 6) = 0
            Ray(Ns, 7) = AlphaImageDeg
            Ray(Ns, 8) = TMAG
            Ray(Ns, 9) = AlphaObjDeg
            Ray(Ns, 10) = TVNA
            Ray(Ns, 11) = TUNA
            Ray(Ns, 12) = TWNA
            ' Every completed trace ends here, reporting SKEW's IRET at surface Msurf.
            If Ns = Msurf Then GoTo namelessLabel1
            Ray(Ns + 1, 1) = YA
            Ray(Ns + 1, 2) = XA
            Ray(Ns + 1, 3) = Z4 + Th(Ns + 1)
            If IRET <> 0 Then GoTo namelessLabel1
            'Skew ray now starts from the next surface...
            SXR = XA
            SYR = YA
            Zr_Renamed = Z4
            TU = TUNA
            TV = TVNA
            TW = TWNA
        Next Ns
        Exit Sub

namelessLabel1:
        'Set the error code and the surface number where the trace stopped
        NERR = Ns
        ' Code 1 is charged to the next surface.
        If IRET = 1 Then NERR = Ns + 1
        IERRAY(1) = IRET
        IERRAY(2) = NERR
    End Sub


    ''' <summary>
    ''' Forwards every argument to TSKEW_AnySysMag; no stop clear aperture is passed.
    ''' </summary>
    Sub TSKEW(ByRef IW As Object, ByRef IAOCHK As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Yr As Object, ByRef Xr As Object, ByRef MemoSave As Object, ByRef PrinFlag As Object)
        'Traces a skew ray from an arbitrary point source.  The user defines
        'the point source using FY, FX, FZ, and Yr, Xr.

        TSKEW_AnySysMag(IW, IAOCHK, FY, FX, FZ, Yr, Xr, MemoSave, PrinFlag)

    End Sub
End Module
