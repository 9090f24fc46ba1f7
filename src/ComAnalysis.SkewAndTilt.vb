' Refracts or reflects one ray at surface ISSI-1's successor and carries it to the next surface,
' passing positions, directions and the IER error flag through ByRef arguments and module-level
' surface arrays. Plane and spherical surfaces are solved in closed form. An off-axis ray meeting
' a conic or aspheric surface is first walked onto that surface by iteration. The hit point is
' then moved into the next surface's frame, through CTILT when that surface has a tilt, and
' intersected with it. IER ends at 1 when the next sphere is missed, 2 when the aspheric iteration
' fails, and 4 when the square root for the new direction would be negative.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ComAnalysis

    '************************************************************************

    Public Sub SKEW(ByRef IW As Object, ByRef ISSI As Object, ByRef A1 As Object, ByRef b1 As Object, ByRef C1 As Object, ByRef X1 As Object, ByRef Y1 As Object, ByRef Z1 As Object, ByRef DN0 As Object, ByRef DM0 As Object, ByRef DL0 As Object, ByRef A2 As Object, ByRef b2 As Object, ByRef C2 As Object, ByRef X2 As Object, ByRef Y2 As Object, ByRef Z2 As Object, ByRef IER As Object)
        Dim r, u As Double
        Dim IM As Short
        Dim u0 As Double
        Dim L2, L1 As Short
        Dim WW3 As String
        Dim test, test2, test3 As Double
        Dim RS, SQ, SL As Double
        Dim PL, ANF, tt As Double
        Dim p, q, c As Double
        Dim cr As Double
        Dim ANP As Double
        Dim sag As Double
        Dim u5, cu, s, w, v As Double
        Dim u7, u6 As Double
        Dim RAT As Double
        Dim G As Double
        Dim F As Double
        Dim k As Double
        Dim SP As Double
        Dim L3 As Short
        Dim V7 As Double
        Dim V9 As Double
        Dim t, ty, tz As Double
        Const EP As Double = 0.00000001 'Test value for ray intersection
        Const MAXIT As Short = 50 'Maximum iterations allowed in skew ray trace
        WW3 = "REFL  " 'Set surface type initially
        Const PI As Double = PAIU
        L3 = 0
        ' L1 is the side the ray arrives from and L1+1 the surface being crossed, so the Rn values
        ' of L1 and L1+1 act as the incoming and outgoing indices.
        L1 = ISSI - 1
        IER = 0 'Initialize error flag
        r = Rn(L1, IW)
        u = Rn(L1 + 1, IW)
        If L1 = Msurf Then u = r 'u not explicitly defined defined at image
        test = X1 * X1 + Y1 * Y1

        '   Test for an x,y = 0,0 ray
        If test < 0.00000001 Then GoTo 15
        '   Test for a baseline-to-baseline skew ray
        If Conic(L1 + 1) <> 0 Or ASPV(L1 + 1, 1) <> 0 Or ASPV(L1 + 1, 2) <> 0 Or ASPV(L1 + 1, 3) <> 0 Or ASPV(L1 + 1, 4) <> 0 Then GoTo 20
15:     If r <> u Then GoTo 10
        'Parallel launch
        A2 = A1 : b2 = b1 : C2 = C1 : GoTo 50
10:     'Plane surface test
        ' Used for base surfaces and for rays with x²+y² below 1e-8; X1,Y1,Z1 is taken as already
        ' lying on the surface.
        If cv(L1 + 1) <> 0 Then GoTo 40
        '   Surface is a plane so take care of sign, transform L, M, N,
        '   and then find projected value of L1 from unit circle.
        If Rn(L1, IW) * Rn(L1 + 1, IW) >= 0 Then GoTo 30
        ' Opposite signs of the two Rn values mark a reflection, and at a plane only the z cosine
        ' flips.
        A2 = A1 : b2 = b1 : C2 = -(C1) : GoTo 50
30:     r = Math.Abs(r) : u = Math.Abs(u)
        ' Snell's law at a plane: for r=1, u=1.5, A1=0.6 and b1=0, A2 is 0.4 and C2 is
        ' sqrt(2.25-0.36)/1.5≈0.917, a unit vector; cu at or below zero gives error 4.
        cu = u * u - r * r * (A1 * A1 + b1 * b1)
        If cu <= 0 Then GoTo 80
        A2 = A1 * r / u : b2 = b1 * r / u
        C2 = Math.Sqrt(cu) / u : GoTo 50

40:     'Spherical surface
        w = A1 : s = b1
        v = C1
        If Rn(L1, IW) * Rn(L1 + 1, IW) >= 0 Then GoTo 65
        w = -(A1) : s = -(b1) : v = -(C1)
65:     cr = (-(X1) * w - Y1 * s) * cv(L1 + 1) + (1 - Z1 * cv(L1 + 1)) * v
        cu = u * u - r * r + r * cr * (r * cr)
        If cu < 0 Then GoTo 80
        ' cu becomes the multiple of the normal added to r times the direction, so dividing by u
        ' yields the new unit direction.
        cu = (-r * cr + Math.Sqrt(cu)) * cv(L1 + 1) 'Calculate change in length
        A2 = (r * w - X1 * cu) / u
        b2 = (r * s - Y1 * cu) / u : C2 = (r * v + (1 / cv(L1 + 1) - Z1) * cu) / u : GoTo 50

        '       Ray trace for non-baseline to baseline skew ray case
        '       Shift surface vertex to origin
20:     q = Y1 : p = X1 : c = Z1 : w = A1 : s = b1 : v = C1
        ' A ray heading toward -z is reversed so the iteration and the refraction work on a
        ' forward direction; its sign is put back after refraction.
        If C1 < 0 Then w = -(A1) : s = -(b1) : v = -(C1)
        For L2 = 1 To MAXIT
            test = q * q + p * p
            ' Each pass finds the sag and an unnormalised normal at the current x,y, then steps
            ' along the ray to cancel the z error; DL0 below zero means x,y lies outside the
            ' conic's reach.
            DL0 = 1 - (Conic(L1 + 1) + 1) * cv(L1 + 1) * cv(L1 + 1) * test
            If DL0 < 0 Then GoTo 60
            DL0 = Math.Sqrt(DL0)
            sag = cv(L1 + 1) * test / (1 + DL0)
            ANP = 0
            If IASPV(L1 + 1) <> 0 Then
                u0 = test
                For IM = 1 To 4
                    ' Adds ASPV terms times rho^4, rho^6, rho^8 and rho^10 to the sag, with
                    ' matching slope terms scaled by DL0 in ANP.
                    ANP = ANP + 2 * (IM + 1) * ASPV(L1 + 1, IM) * DL0 * u0
                    u0 = u0 * test
                    sag = sag + ASPV(L1 + 1, IM) * u0
                Next IM
            End If
            DM0 = -(q) * (cv(L1 + 1) + ANP) : DN0 = -(p) * (cv(L1 + 1) + ANP) : V9 = w * DN0 + s * DM0 + v * DL0
            If V9 = 0 Then GoTo 60
            V7 = DL0 * (sag - c) / V9
            p = V7 * w + p : q = V7 * s + q : c = V7 * v + c
            If Math.Abs(sag - c) < EP Then GoTo 23
        Next L2
        ' Fifty passes without the z error falling under EP end in error 2.
        GoTo 60
23:     Y1 = q : X1 = p : Z1 = c 'ray trace to surface complete
        test = DM0 * DM0 + DN0 * DN0 + DL0 * DL0
        F = r / u
        test2 = F * F
        ' Vector form of Snell's law with unnormalised normal N: the result is F·D + k·N, with k
        ' chosen to give unit length.
        test3 = test * (1 - test2) + test2 * V9 * V9
        If test3 < 0 Then GoTo 80
        test3 = Math.Sqrt(test3)
        If test = 0 Then GoTo 80
        k = (test3 - F * V9) / test
        A2 = F * w + k * DN0 : b2 = F * s + k * DM0
        C2 = F * v + k * DL0
        ' The result is negated once for a reversed incoming ray and once for a reflection, and
        ' the two cancel when both apply.
        If C1 > 0 And (Rn(L1, IW) * Rn(L1 + 1, IW) < 0) Then A2 = -(A2) : b2 = -(b2) : C2 = -(C2)
        If C1 < 0 And Rn(L1, IW) * Rn(L1 + 1, IW) > 0 Then A2 = -(A2) : b2 = -(b2) : C2 = -(C2)
50:
        'Shift ray intersect coordinates from vertex to component vertex at exit
        If L1 = Msurf Then X2 = X1 : Y2 = Y1 : Z2 = Z1 : GoTo 550
        ' Z is moved from this vertex to the next one by subtracting Th(L1+1); at the image
        ' surface the point is returned unmoved.
        t = X1 : ty = Y1 : tz = Z1 - Th(L1 + 1)
        u6 = t : u5 = ty : u7 = tz
        ' These copies stand when the next surface needs no decenter and CTILT leaves them alone,
        ' which it does for ITILT values other than 1 and -1.
        RS = A2 : SQ = b2 : SL = C2
        '       Test for tilt behind
        If L1 + 1 <= Msurf And ITILT(L1 + 1) = 0 Then u5 = ty - DEC(L1 + 1, 1) : u6 = t - DEC(L1 + 1, 2)
        'MAR 22 2003
        If L1 + 1 <= Msurf And ITILT(L1 + 1) <> 0 Then CTILT(L1 + 1, A2, b2, C2, X1, Y1, tz, RS, SQ, SL, u6, u5, u7)
        'Test for singular direction cosines and project until next surface
        If SL >= 0 Then
            ' The transfer direction is turned toward +z so distances are measured forward, while
            ' A2, b2 and C2 keep their own sign for the caller.
            RAT = RS
            SP = SQ
            G = SL
        Else
            RAT = -RS
            SP = -SQ
            G = -SL
        End If
100:    If L1 + 2 <= Msurf And cv(L1 + 2) <> 0 Then GoTo 110
115:    PL = 0
        ' Carries the point to the z=0 plane; with G zero the ray stays at u6,u5.
        If G <> 0 Then PL = -u7 / G
        X2 = u6 + RAT * PL : Y2 = u5 + SP * PL : Z2 = 0 : GoTo 550
110:    SL = 1 / cv(L1 + 2)
        ' Sphere centred at z=SL: with u6=u5=u7=0, G=1 and SL=10, ANF is 10, tt is 100, and q
        ' below comes out 0, the vertex.
        ANF = -u6 * RAT - u5 * SP - (u7 - SL) * G
        tt = -u6 * u6 - u5 * u5 - (u7 * u7 - 2 * SL * u7) + ANF * ANF
        ' A miss is not an error when the next surface is a conic, which falls back to its vertex
        ' plane; otherwise IER becomes 1.
        If tt < 0 Then GoTo 105 Else GoTo 120
105:    If L1 + 2 <= Msurf And Conic(L1 + 2) <> 0 Then GoTo 115 Else GoTo 90
120:    tt = Math.Sqrt(tt)
        ' Giving the root the radius's sign picks the intersection nearer the vertex.
        If SL < 0 Then tt = -tt
        q = ANF - tt
        X2 = u6 + RAT * q : Y2 = u5 + SP * q : Z2 = u7 + G * q
        If X2 = 0 And Y2 = 0 Then Z2 = 0
        GoTo 550
90:     IER = 1 : GoTo 550
60:     IER = 2
        GoTo 550
80:     IER = 4
550:
        'MAR 22,2003
        If C2 > 1 Then C2 = 1
        ' Rounding can push the cosine just past ±1, and this clamp runs on every exit, error
        ' paths included.
        If C2 < -1 Then C2 = -1
    End Sub

    '************************************************************************
    Public Sub CTILT(ByRef ISS As Object, ByRef A1 As Object, ByRef b1 As Object, ByRef C1 As Object, ByRef X1 As Object, ByRef Y1 As Object, ByRef Z1 As Object, ByRef A2 As Object, ByRef b2 As Object, ByRef C2 As Object, ByRef X2 As Object, ByRef Y2 As Object, ByRef Z2 As Object)

        Dim Alpha, Beta, Gamma As Double
        Dim ADA, BDA, CDA, SAD, SBD, SGD As Double
        Dim V5, V4, V6 As Double
        Const PI As Double = PAIU

        ' TILT is in degrees, and the third angle enters with opposite sign.
        Alpha = TILT(ISS, 1) * PI / 180
        Beta = TILT(ISS, 2) * PI / 180
        Gamma = -TILT(ISS, 3) * PI / 180

        ADA = Math.Cos(Alpha)
        BDA = Math.Cos(Beta)
        CDA = Math.Cos(Gamma)
        SAD = Math.Sin(Alpha)
        SBD = Math.Sin(Beta)
        SGD = Math.Sin(Gamma)
        If ITILT(ISS) = 1 Then
            ' Decenter first (DEC column 1 is y, column 2 is x), then the same rotation goes to
            ' point and direction.
            V5 = Y1 - DEC(ISS, 1) : V4 = X1 - DEC(ISS, 2) : V6 = Z1
            X2 = V4 * BDA * CDA - V5 * BDA * SGD + V6 * SBD
            Y2 = V4 * (SAD * SBD * CDA + ADA * SGD) + V5 * (-SAD * SBD * SGD + ADA * CDA) - V6 * SAD * BDA
            Z2 = V4 * (-ADA * SBD * CDA + SAD * SGD) + V5 * (ADA * SBD * SGD + SAD * CDA) + V6 * ADA * BDA
            A2 = A1 * BDA * CDA - b1 * BDA * SGD + C1 * SBD
            b2 = A1 * (SAD * SBD * CDA + ADA * SGD) + b1 * (-SAD * SBD * SGD + ADA * CDA) - C1 * SAD * BDA
            C2 = A1 * (-ADA * SBD * CDA + SAD * SGD) + b1 * (ADA * SBD * SGD + SAD * CDA) + C1 * ADA * BDA
        End If

        '         Decenter followed by tilt after
        If ITILT(ISS) = -1 Then
            ' Applies the transpose of the ITILT=1 matrix, which is its inverse, and then adds the
            ' decenter back, so this undoes the ITILT=1 transform.
            X2 = X1 * BDA * CDA + Y1 * (ADA * SGD + SAD * SBD * CDA) + Z1 * (SAD * SGD - ADA * SBD * CDA) + DEC(ISS, 2)
            Y2 = -X1 * BDA * SGD + Y1 * (ADA * CDA - SAD * SBD * SGD) + Z1 * (SAD * CDA + ADA * SBD * SGD) + DEC(ISS, 1)
            Z2 = X1 * SBD - Y1 * SAD * BDA + Z1 * ADA * BDA
            A2 = A1 * BDA * CDA + b1 * (ADA * SGD + SAD * SBD * CDA) + C1 * (SAD * SGD - ADA * SBD * CDA)
            b2 = -A1 * BDA * SGD + b1 * (ADA * CDA - SAD * SBD * SGD) + C1 * (SAD * CDA + ADA * SBD * SGD)
            C2 = A1 * SBD - b1 * SAD * BDA + C1 * ADA * BDA
        End If
    End Sub

End Module
