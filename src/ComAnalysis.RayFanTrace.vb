' Traces the fans of rays used to evaluate aberrations at one field point and supplies two surface
' helpers. RayFanTrace first traces the chief ray with ChiefTrace and stores its image-surface
' data in ChiefMemory. For each wavelength it then traces a Y fan and an X fan through TSKEW and
' records each ray's offsets from that chief ray, together with error codes, into arrays indexed
' by field, wavelength and ray. The fans depend on ChiefMemory, so ChiefTrace must run first. SAGZ
' gives the sag of a conic surface with aspheric terms, and SKEWXP carries a ray onto the next
' surface as a sphere or a plane.
Option Strict Off
Option Explicit On
Partial Module ComAnalysis

    Public Sub RayFanTrace(ByRef Object_Renamed As System.Windows.Forms.Form, ByRef NumOrGraph As Object, ByRef iFanField As Object)
        tempRayInterFace = RayInterFace
        RayObjYV = FanObjYV(iFanField)
        RayObjXV = 0
        RayObjZV = 0
        RayObjYtemp = RayObjYV
        RayObjXtemp = RayObjXV
        Dim RayObjY, RayObjX, RayObjZ As Double
        RayObjY = RayObjYV * SCY0
        RayObjX = RayObjXV * SCY0
        RayObjZ = RayObjZV * SCY0
        ' A value of 0 reads the ray ranges from the RayEval2 dialog, and 1 uses a fixed fan for
        ' the tables. Any other value keeps whatever ranges and counts are already stored.
        If NumOrGraph = 0 Then '<< Ray Eval. >>
            DefocusZ = Val(RayEval2.Parm1Box.Text)
            RayYloV = Val(RayEval2.RayYloBox.Text)
            RayYupV = Val(RayEval2.RayYupBox.Text)
            RayYNbrV = Val(RayEval2.RayYNbrBox.Text)
            If RayYNbrV < 0 Then
                If Language = "ENG" Then
                    MsgBox("Number of rays < 0.", , AppName)
                Else
                    MsgBox("光線本数が負値です", , AppName)
                End If
                RayEval2.RayYNbrBox.Focus() : Exit Sub
            ElseIf RayYNbrV = 0 Then
                ' A count of zero falls back to 11 Y rays and 6 X rays; a negative count stops the
                ' routine before any tracing.
                RayYNbrV = 11
            End If
            RayXloV = Val(RayEval2.RayXloBox.Text)
            RayXupV = Val(RayEval2.RayXupBox.Text)
            RayXNbrV = Val(RayEval2.RayXNbrBox.Text)
            If RayXNbrV < 0 Then
                If Language = "ENG" Then
                    MsgBox("Number of rays < 0.", , AppName)
                Else
                    MsgBox("光線本数が負値です", , AppName)
                End If
                RayEval2.RayXNbrBox.Focus() : Exit Sub
            ElseIf RayXNbrV = 0 Then
                RayXNbrV = 6
            End If
        ElseIf NumOrGraph = 1 Then '<< TabularFans().. >>
            DefocusZ = Val(RayEval2G.Parm1Box.Text)
            RayYloV = -1 : RayYupV = 1 : RayYNbrV = 21
            RayXloV = 0 : RayXupV = 1 : RayXNbrV = 11
        End If
        Dim RayYps, RayYpe, RayXps, RayXpe As Double
        ' With telecentric incidence and ASTOP 0, the fan is centred on the object height.
        ' Otherwise the normalized limits are only scaled, by SAY0 when ASTOP is nonzero and by
        ' SAY1 when it is zero.
        If IncidentTelecen = 1 And ASTOP = 0 Then
            RayYps = RayObjY + RayYloV * SAY1
            RayYpe = RayObjY + RayYupV * SAY1
            RayXps = RayObjX + RayXloV * SAY1
            RayXpe = RayObjX + RayXupV * SAY1
        ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
            RayYps = RayYloV * SAY0
            RayYpe = RayYupV * SAY0
            RayXps = RayXloV * SAY0
            RayXpe = RayXupV * SAY0
        ElseIf ASTOP = 0 Then
            RayYps = RayYloV * SAY1
            RayYpe = RayYupV * SAY1
            RayXps = RayXloV * SAY1
            RayXpe = RayXupV * SAY1
        Else
            RayYps = RayYloV * SAY0
            RayYpe = RayYupV * SAY0
            RayXps = RayXloV * SAY0
            RayXpe = RayXupV * SAY0
        End If

        Dim Y1, dY As Double
        Dim dX As Double
        Dim NF, N0, IW, IWSTOP As Short
        Dim arg2, arg3 As Double
        tempRayInterFace = RayInterFace
        ' RayInterFace is 1 during the chief trace and 0 during the fans, and the saved value is
        ' put back at the end. A chief-ray error exits with RayInterFace set to 11 instead.
        RayInterFace = 1
        Nstop = ASTOP
        ICENT = 1
        IW = 0
        IWSTOP = 1
        arg2 = 0
        arg3 = 0
        N0 = 1
        Call ChiefTrace(RayObjY, RayObjX, RayObjZ, N0, arg2, arg3, IWSTOP)
        If ChiefRayError <> 0 Then
            RayInterFace = 11
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        yIMG1 = yIMG
        xIMG1 = xIMG
        TFS1 = TFS
        SFS1 = SFS
        DIST1 = DIST
        SphereImY1 = SphereImY
        SphereImR1 = SphereImR
        OPLchief1 = OPLchief
        PlaneYeCt1 = PlaneYeCt
        Dim indx1 As Short
        ' Keeps 13 components of the chief ray at surface Msurf, because each later TSKEW call
        ' overwrites Ray. Components 1 and 2 serve as positions and 4 and 5 as angles in degrees.
        For indx1 = 0 To 12
            ChiefMemory(indx1) = Ray(Msurf, indx1)
        Next indx1

        RayInterFace = 0
        Nstop = ASTOP
        N0 = WaveNbrV
        IW = 1
        NF = 1
        IWSTOP = 0
        Dim I As Short
        Dim indx As Short
        Dim DYF, DXF As Double
        Dim Y2, X2, Y0, X0, T0, T1 As Double
        For I = 1 To Nwave
            If RayYNbrV > 1 Then
                ' In the fixed table case, Y runs from -1 to 1 with 21 rays, so DYF = 2/20 = 0.1
                ' and the relative heights go 1, 0.9, ..., 0, ..., -1. Rays are traced from the
                ' upper limit downward.
                dY = (RayYpe - RayYps) / (RayYNbrV - 1)
                DYF = (RayYupV - RayYloV) / (RayYNbrV - 1)
            Else
                dY = 0 : DYF = 0
            End If
            For indx = 1 To RayYNbrV
                YFanYreL(indx) = RayYupV - (indx - 1) * DYF
                Y1 = RayYpe - (indx - 1) * dY
                Y2 = Y1
                ' A ray closer to zero than 0.00001 is traced at +0.00001, while YFanYref keeps
                ' the unshifted Y1.
                If Math.Abs(Y2) < 0.00001 Then Y2 = 0.00001
                X2 = 0
                Call TSKEW(I, IW, RayObjY, RayObjX, RayObjZ, Y2, X2, NF, IWSTOP)
                FanYErCode(iFanField, I, indx) = IERRAY(1)
                FanYErSurf(iFanField, I, indx) = IERRAY(2)
                YFanYref(indx) = Y1
                YFanXref(indx) = 0
                YFanDY(iFanField, I, indx) = Ray(Msurf, 1) - ChiefMemory(1)
                YFanDYA(iFanField, I, indx) = Ray(Msurf, 4) - ChiefMemory(4)
                YFanDX(iFanField, I, indx) = 0
                YFanDXA(iFanField, I, indx) = 0
                Y0 = ChiefMemory(1)
                yIMG = Ray(Msurf, 1)
                T0 = Math.Tan(ChiefMemory(4) * Pi / 180)
                T1 = Math.Tan(Ray(Msurf, 4) * Pi() / 180)
                YFanLAY(iFanField, I, indx) = 0
                ' This is the axial distance at which the fan ray crosses the chief ray. For
                ' example, a 0.01 height offset with a tangent difference of 0.1 gives -0.1. It
                ' stays 0 when the two slopes are equal.
                If T1 <> T0 Then
                    YFanLAY(iFanField, I, indx) = -(yIMG - Y0) / (T1 - T0)
                End If
            Next indx
            If RayXNbrV > 1 Then
                dX = (RayXpe - RayXps) / (RayXNbrV - 1)
                DXF = (RayXupV - RayXloV) / (RayXNbrV - 1)
            Else
                dX = 0 : DXF = 0
            End If
            For indx = 1 To RayXNbrV
                Y1 = 0
                XFanXreL(indx) = RayXupV - (indx - 1) * DXF
                X2 = RayXpe - (indx - 1) * dX
                ' Cleared before each trace so that FanXimgDirChk holds only the flag set by this
                ' ray.
                ImageDirectionCheck = 0
                Call TSKEW(I, IW, RayObjY, RayObjX, RayObjZ, Y1, X2, NF, IWSTOP)
                FanXimgDirChk(iFanField, I, indx) = ImageDirectionCheck
                FanXErCode(iFanField, I, indx) = IERRAY(1)
                FanXErSurf(iFanField, I, indx) = IERRAY(2)
                XFanXref(indx) = X2
                XFanDY(iFanField, I, indx) = Ray(Msurf, 1) - ChiefMemory(1)
                XFanDYA(iFanField, I, indx) = Ray(Msurf, 4) - ChiefMemory(4)
                XFanDX(iFanField, I, indx) = Ray(Msurf, 2) - ChiefMemory(2)
                XFanDXA(iFanField, I, indx) = Ray(Msurf, 5) - ChiefMemory(5)
                X0 = ChiefMemory(2)
                xIMG = Ray(Msurf, 2)
                T0 = Math.Tan(ChiefMemory(5) * Pi / 180)
                T1 = Math.Tan(Ray(Msurf, 5) * Pi() / 180)
                XFanLAX(iFanField, I, indx) = 0
                If T1 <> T0 Then
                    XFanLAX(iFanField, I, indx) = -(xIMG - X0) / (T1 - T0)
                End If
            Next indx
        Next I
        RayInterFace = tempRayInterFace
    End Sub

    Public Sub SAGZ(ByRef ISS As Object, ByRef Y As Object, ByRef X As Object, ByRef Z As Object, ByRef IER As Object)
        IER = 0
        Dim R2, TS As Double
        R2 = Y * Y + X * X
        ' Computes z = cv*r²/(1+sqrt(TS)) plus the aspheric terms. For Y=3 and X=4, R2 is 25.
        TS = 1 - (Conic(ISS) + 1) * cv(ISS) ^ 2 * R2
        ' Setting TS to 0 lets the square root go ahead, so Z is still returned alongside IER = 1.
        If TS < 0 Then '.. The surface at the point (Y, X) does not exist.
            IER = 1
            TS = 0
        End If
        Z = cv(ISS) * R2 / (1 + Math.Sqrt(TS))
        Dim K As Short
        ' K = 1 to 4 adds ASPV terms in R2^2 through R2^5, which are powers 4 to 10 of the radial
        ' distance.
        For K = 1 To 4
            Dim jj As Short
            jj = K + 1
            Z = Z + ASPV(ISS, K) * R2 ^ jj
        Next K
    End Sub

    Public Sub SKEWXP(ByRef IW As Object, ByRef ISSI As Object, ByRef A1 As Object, ByRef b1 As Object, ByRef C1 As Object, ByRef X1 As Object, ByRef Y1 As Object, ByRef Z1 As Object, ByRef DN0 As Object, ByRef DM0 As Object, ByRef DL0 As Object, ByRef A2 As Object, ByRef b2 As Object, ByRef C2 As Object, ByRef X2 As Object, ByRef Y2 As Object, ByRef Z2 As Object, ByRef IER As Object)
        Dim TOLKX As Double = 0.000001
        Dim MAXITKX As Short = 20
        Dim ISREFL As String = "REFL  "
        Dim CVN As Double = PAIU
        Dim II As Short
        II = 0

        '<--  Calculation of the surface number of the medium '2'  -->
        Dim i As Short = 1
        IER = 0
        Dim J1, J2 As Double
        ' Only the first surface pair is handled, because i is fixed at 1.
        J1 = RnTemp(i, IW) : J2 = RnTemp(i + 1, IW)
        If i = Msurf Then J2 = J1

        '<--  Transformation of the 2nd Coordinate Systems  -->
        Dim T As Double
        T = X1 * X1 + Y1 * Y1

        A2 = A1 : b2 = b1 : C2 = C1
        Dim X0, Y0, Z0 As Double
        X0 = X1 : Y0 = Y1
        ' Moves the start point into the frame of the next surface by adding ThTemp(i+1) along z.
        Z0 = Z1 + ThTemp(i + 1)

        Dim Xs, Ys, Zs As Double
        Xs = X0 : Ys = Y0 : Zs = Z0
        Dim Ad, Bd, Cd As Double
        Ad = A2 : Bd = b2 : Cd = C2
        Dim Ar, Br, Cr As Double
        ' The direction is flipped when it points toward negative z, so Cr is never negative in
        ' the intersection below.
        If Cd >= 0 Then
            Ar = Ad : Br = Bd : Cr = Cd
        Else
            Ar = -Ad : Br = -Bd : Cr = -Cd
        End If

        If CvTemp(i + 1) = 0 Then GoTo StraightLine

        Dim RV, XP, D2, K1 As Double
        RV = 1 / CvTemp(i + 1)
        ' This solves XP² - 2·K1·XP + (Xs²+Ys²+Zs²-2·RV·Zs) = 0 for a sphere through the origin
        ' centred at (0,0,RV). The solution holds only if (Ar,Br,Cr) has unit length.
        K1 = -Xs * Ar - Ys * Br - (Zs - RV) * Cr
        D2 = -Xs * Xs - Ys * Ys - (Zs * Zs - 2 * RV * Zs) + K1 * K1

        ' A negative discriminant means the line misses the sphere, so the routine jumps to
        ' OutError with IER = 1.
        If D2 < 0 Then GoTo OutError
        D2 = Math.Sqrt(D2)
        ' The sign of the root follows the sign of RV, which picks the intersection nearer the
        ' vertex.
        If RV < 0 Then D2 = -D2

        XP = K1 - D2

        X2 = Xs + Ar * XP
        Y2 = Ys + Br * XP
        Z2 = Zs + Cr * XP
        ' A hit exactly on the axis forces Z2 to 0.
        If X2 = 0 And Y2 = 0 Then Z2 = 0

        GoTo LNORM
StraightLine:
        XP = 0
        ' A plane surface is met at z = 0. If Cr is 0, XP stays 0 and the start point is used
        ' unchanged.
        If Cr <> 0 Then XP = -Zs / Cr

        X2 = Xs + Ar * XP
        Y2 = Ys + Br * XP
        Z2 = 0

        GoTo LNORM

OutError:
        IER = 1

LNORM:
        ' C2 is kept within [-1, 1] so that later angle functions get a valid cosine.
        If C2 > 1 Then C2 = 1
        If C2 < -1 Then C2 = -1
    End Sub

End Module
