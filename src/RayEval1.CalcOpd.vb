' Computes the optical path difference (OPD) of one stored ray against the chief ray. It also
' writes per-wavelength OPD sample tables to a text file, intersects a ray with a single plane or
' sphere, and loads display presets for 3D plots. CalcOpd reads one row of ComAnalysis.OpdMemory.
' It then fills DEFINI's temporary thickness, curvature and index arrays just before calling
' ComAnalysis.SKEWXP, so those arrays are shared state that the trace depends on. SaveOpdData
' expects calls for wavelengths iwStart through iwEnd: the first call opens file number 9 and
' writes the header, each call appends a block, and the iwEnd call closes it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math

Partial Friend Class RayEval1
    Inherits System.Windows.Forms.Form

#Region "ImageBeamWidthCalculation"
    ''' <summary>
    ''' Returns the OPD for row jj of OpdMemory, with the object point shifted by ydel and xdel. On
    ''' a failed trace it sets error codes and returns 1.0E+15. The row supplies the surface-1 X and
    ''' Y in columns 1–2, direction cosines in 4–6 and the object point in 7–9; columns 10 and 11
    ''' enter the path-length sum.
    ''' </summary>
    Private Function CalcOpd(ByRef jj As Object, ByRef ydel As Object, ByRef xdel As Object) As Object

        Dim wErr As Object
        ' The large value returned in place of an OPD when the trace fails.
        wErr = 1.0E+15

        Dim Yb As Double 'Yobject(SourcePoint)
        ' ChiefYb is subtracted here so the trace runs relative to the chief ray height, and it is
        ' added back to the image-side Y after the trace.
        Yb = ComAnalysis.OpdMemory(jj, 7) - ComAnalysis.ChiefYb + ydel
        Dim Xb As Double 'Xobject(SourcePoint)
        Xb = ComAnalysis.OpdMemory(jj, 8) + xdel
        Dim Zb As Double 'Zobject(SourcePoint)
        Zb = ComAnalysis.OpdMemory(jj, 9)
        Dim L As Double 'Lw, Ray direction cosine
        L = ComAnalysis.OpdMemory(jj, 4)
        Dim m As Double 'Mw, Ray direction cosine
        m = ComAnalysis.OpdMemory(jj, 5)
        Dim n As Double 'Nw, Ray direction cosine
        n = ComAnalysis.OpdMemory(jj, 6)

        DEFINI.CvTemp(0) = 0
        Dim Xe As Double 'X at the surface 1
        Xe = ComAnalysis.OpdMemory(jj, 1)
        Dim Ye As Double 'Y at the surface 1
        Ye = ComAnalysis.OpdMemory(jj, 2)

        Dim ze As Double
        Dim ISIGNb As Short
        'Check if Ray will reach the surface 1
        Call ComAnalysis.SAGZ(DEFINI.Msurf - 1, Xe, Ye, ze, ISIGNb)

        ' The sag ze that SAGZ gives for surface Msurf - 1 at (Xe, Ye) is taken off that surface's
        ' thickness, so the temporary system starts where the ray meets that surface.
        DEFINI.ThTemp(0) = DEFINI.Th(DEFINI.Msurf - 1) - ze

        DEFINI.CvTemp(1) = 0
        DEFINI.CvTemp(2) = 0
        ' Chooses the reference distance d: IRefSphereImgPos 0 takes SphereEX, 1 takes SphereLX,
        ' any other value SphereFX. d becomes the thickness to surface 2, the curvature -1/d (left
        ' at 0, flat, when d is 0) and -d as the return thickness. For example, d = 50 gives
        ' ThTemp(1) = 50, CvTemp(2) = -0.02 and ThTemp(2) = -50.
        If ComAnalysis.IRefSphereImgPos = 0 Then
            DEFINI.ThTemp(1) = ComAnalysis.SphereEX
            If ComAnalysis.SphereEX <> 0 Then DEFINI.CvTemp(2) = -1 / ComAnalysis.SphereEX
            DEFINI.ThTemp(2) = -ComAnalysis.SphereEX
        ElseIf ComAnalysis.IRefSphereImgPos = 1 Then
            DEFINI.ThTemp(1) = ComAnalysis.SphereLX
            If ComAnalysis.SphereLX <> 0 Then DEFINI.CvTemp(2) = -1 / ComAnalysis.SphereLX
            DEFINI.ThTemp(2) = -ComAnalysis.SphereLX
        Else
            DEFINI.ThTemp(1) = ComAnalysis.SphereFX
            If ComAnalysis.SphereFX <> 0 Then DEFINI.CvTemp(2) = -1 / ComAnalysis.SphereFX
            DEFINI.ThTemp(2) = -ComAnalysis.SphereFX
        End If

        Dim i As Short
        ' Index 1 in all five wavelength slots of the three temporary surfaces makes the trace run
        ' in air.
        For i = 1 To 5
            DEFINI.RnTemp(0, i) = 1
            DEFINI.RnTemp(1, i) = 1
            DEFINI.RnTemp(2, i) = 1
        Next i
        'Calculate Ray-trace from Obj-Surf(1) to the retro-ref Sphere.
        Dim Surf As Short
        Dim IER As Short
        Dim Dn As Double
        Dim Dm As Double
        Dim Dl As Double
        Dim Ai As Double
        Dim Bi As Double
        Dim Ci As Double
        'X,Y,Z coord values on the Image point sphere
        Dim Xi As Double
        Dim Yi As Double
        Dim Zi As Double
        Surf = 1
        ' Traces from the object point through the temporary surfaces; Xi, Yi, Zi receive the
        ' point reached, and a nonzero ISIGNb afterwards is treated as failure.
        Call ComAnalysis.SKEWXP(IER, Surf, m, L, n, Xb, Yb, Zb, _
                                Dn, Dm, Dl, _
                                Ai, Bi, Ci, _
                                Xi, Yi, Zi, _
                                ISIGNb)
        ' On failure the error codes are recorded, with Msurf kept in IERRAY(2), and OPDval is
        ' left unchanged.
        If ISIGNb <> 0 Then
            ComAnalysis.ImageOpdError = 91
            ComAnalysis.IERRAY(1) = 92
            ComAnalysis.IERRAY(2) = DEFINI.Msurf
            Return wErr
        End If

        Xi = Xi + xdel
        Yi = Yi + ComAnalysis.ChiefYb + ydel
        ' The sphere radius SphereImR shifts Zi toward the side given by the sign of the reference
        ' distance, so a negative ThTemp(1) lowers Zi by the radius.
        If DEFINI.ThTemp(1) < 0.0# Then
            Zi = Zi - ComAnalysis.SphereImR
        Else
            Zi = Zi + ComAnalysis.SphereImR
        End If
        Dim Xs As Double
        Dim Ys As Double
        Dim Zs As Double
        Xs = Xe
        Ys = Ye
        ' Puts the surface-1 point in the same frame as the sphere point, using negative thickness
        ' plus sag.
        Zs = -DEFINI.Th(DEFINI.Msurf - 1) + ze

        'Calcurate arbitral optical path from an Object-position to a Image-position
        Dim tmp As Double
        'Optical Path length OPL before the surface 1
        tmp = (Yi - Xs) ^ 2 + (Xi - Ys) ^ 2 + (Zi - Zs) ^ 2

        tmp = Sqrt(tmp)
        ' The straight distance takes the sign of Zi - Zs, so a segment running back along -Z
        ' counts as negative path length.
        Dim iSign As Double
        iSign = Zi - Zs
        If iSign < 0 Then
            tmp = -tmp
        End If

        ' OPLarbit is column 11 minus column 10 plus the signed segment. For example, 120.5 - 20.5
        ' + 3.0 = 103.0.
        ComAnalysis.OPLarbit = ComAnalysis.OpdMemory(jj, 11) - ComAnalysis.OpdMemory(jj, 10) + tmp

        ' The OPD is the chief OPL minus this ray's OPL, so a shorter path gives a positive value.
        ' With OPLchief 103.2 and OPLarbit 103.0 the OPD is 0.2.
        ComAnalysis.OPDval = -(ComAnalysis.OPLarbit - ComAnalysis.OPLchief)

        wErr = ComAnalysis.OPDval

        Return wErr

    End Function

#End Region

#Region "D3PlotSet"
    ''' <summary>
    ''' Loads 3D plot presets for the PSF view, with grid counts taken from NimgGrid and zoom 0.1.
    ''' ZahyoFlag here is a local, so DEFINI.ZahyoFlag keeps its previous value.
    ''' </summary>
    Private Sub D3PlotSetPSF()

        DEFINI.AspD3func = 0
        DEFINI.NakimaV = 101
        DEFINI.AspSplineMode = 1
        DEFINI.SplineType = 20
        DEFINI.AspZoomFactor = 0.1
        DEFINI.AspScaleFactor = 1.0#
        DEFINI.DataFuncRenewed = 1
        DEFINI.WireFrameFlag = 2
        DEFINI.D3ColorFlag = 1
        Dim ZahyoFlag As Short
        ZahyoFlag = 0
        DEFINI.xAlpha = 30.0#
        DEFINI.yBeta = -30.0#
        DEFINI.NwireV = ComAnalysis.NimgGrid
        DEFINI.MwireV = ComAnalysis.NimgGrid

        DEFINI.D3ColorThickN = 1
        DEFINI.D3ColorThickM = 1
        DEFINI.DatALPotFlag = 0

        DEFINI.D3Axis = 0

        DEFINI.D3ColorFlag = 1 'Color-3D plot
    End Sub
#End Region

    ''' <summary>
    ''' Appends one wavelength's OPD samples to OpdData.txt under SavePath. Any error sets
    ''' iSaveError to the current iWave, closes file 9 and shows a message in the language chosen by
    ''' ComAnalysis.Language.
    ''' </summary>
    Private Sub SaveOpdData(ByRef iwStart As Object, ByRef iwEnd As Object, ByRef iWave As Object, ByRef Nspdi As Object, ByRef iSaveError As Object)
        iSaveError = 0

        On Error GoTo ErrorHandler
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim strDmy As String
        Dim strHead As String
        Dim FILE_NAME As String
        Dim TextLine As String
        Dim Neye As Object

        ' Only the first wavelength creates the file, and OpenMode.Output replaces an existing
        ' one. That call writes the lens header, a line of six values from ChiefMemory(1..6), then
        ' the wavelength count and the start and end indices. Later calls depend on file 9 still
        ' being open.
        If iWave = iwStart Then
            FILE_NAME = DEFINI.SavePath & "\OpdData.txt"

            'ファイルのオープン
            FileOpen(9, FILE_NAME, OpenMode.Output)
            strHead = DEFINI.LensHeadder
            strDmy = "OPD Diagram Data - " & strHead
            PrintLine(9, strHead)

            Neye = DEFINI.ChiefMemory(1)
            TextLine = VB6.Format(Neye, "0.000000E+00")
            TextLine = " " & VB6.Format(TextLine, "@@@@@@@@@@@@@@@@")
            Print(9, Neye)
            Neye = DEFINI.ChiefMemory(2)
            TextLine = VB6.Format(Neye, "0.000000E+00")
            TextLine = " " & VB6.Format(TextLine, "@@@@@@@@@@@@@@@@")
            Print(9, Neye)
            Neye = DEFINI.ChiefMemory(3)
            TextLine = VB6.Format(Neye, "0.000000E+00")
            TextLine = " " & VB6.Format(TextLine, "@@@@@@@@@@@@@@@@")
            Print(9, Neye)
            Neye = DEFINI.ChiefMemory(4)
            TextLine = VB6.Format(Neye, "0.000000E+00")
            TextLine = " " & VB6.Format(TextLine, "@@@@@@@@@@@@@@@@")
            Print(9, Neye)
            Neye = DEFINI.ChiefMemory(5)
            TextLine = VB6.Format(Neye, "0.000000E+00")
            TextLine = " " & VB6.Format(TextLine, "@@@@@@@@@@@@@@@@")
            Print(9, Neye)
            Neye = DEFINI.ChiefMemory(6)
            TextLine = VB6.Format(Neye, "0.000000E+00")
            TextLine = " " & VB6.Format(TextLine, "@@@@@@@@@@@@@@@@")
            PrintLine(9, Neye)

            TextLine = VB6.Format(ComAnalysis.SPDwaveNbr, "####0")
            TextLine = " " & VB6.Format(TextLine, "@@@@@")
            Print(9, TextLine)
            TextLine = VB6.Format(iwStart, "####0")
            TextLine = " " & VB6.Format(TextLine, "@@@@@")
            Print(9, TextLine)
            TextLine = VB6.Format(iwEnd, "####0")
            TextLine = " " & VB6.Format(TextLine, "@@@@@")
            PrintLine(9, TextLine)

        End If

        ' Each block starts with its sample count Nspdi and a column heading; when Nspdi is zero
        ' or negative, only these two lines are written.
        TextLine = VB6.Format(Nspdi, "####0")
        TextLine = " " & VB6.Format(TextLine, "@@@@@")
        PrintLine(9, TextLine)

        PrintLine(9, "Nbr,Y(m),X(n),OPD,L,K,M")
        Dim I As Short
        If Nspdi > 0 Then
            ' Writes one line per sample: the index, WorkY, WorkX, then SpdMemory columns 5
            ' through 8.
            For I = 1 To Nspdi
                Neye = I
                TextLine = VB6.Format(I, "####0")
                TextLine = " " & VB6.Format(TextLine, "@@@@@")
                Print(9, TextLine)
                Neye = WorkY(I)
                TextLine = VB6.Format(Neye, "0.000000E+00")
                TextLine = " " & VB6.Format(TextLine, "@@@@@@@@@@@@@@@@")
                Print(9, Neye)
                Neye = WorkX(I)
                TextLine = VB6.Format(Neye, "0.000000E+00")
                TextLine = " " & VB6.Format(TextLine, "@@@@@@@@@@@@@@@@")
                Print(9, Neye)
                Neye = ComAnalysis.SpdMemory(I, 5)
                TextLine = VB6.Format(Neye, "0.000000E+00")
                TextLine = VB6.Format(TextLine, "@@@@@@@@@@@@@@@@")
                Print(9, Neye)
                Neye = ComAnalysis.SpdMemory(I, 6)
                TextLine = VB6.Format(Neye, "0.000000E+00")
                TextLine = " " & VB6.Format(TextLine, "@@@@@@@@@@@@@@@@")
                Print(9, Neye)
                Neye = ComAnalysis.SpdMemory(I, 7)
                TextLine = VB6.Format(Neye, "0.000000E+00")
                TextLine = " " & VB6.Format(TextLine, "@@@@@@@@@@@@@@@@")
                Print(9, Neye)
                Neye = ComAnalysis.SpdMemory(I, 8)
                TextLine = VB6.Format(Neye, "0.000000E+00")
                TextLine = " " & VB6.Format(TextLine, "@@@@@@@@@@@@@@@@")
                PrintLine(9, Neye)
            Next I
        End If
        ' Closing only on the last wavelength keeps file 9 open between calls, so calls that stop
        ' before iwEnd leave it open.
        If iWave = iwEnd Then
            FileClose(9)
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Sub

' The handler closes file 9 even when an earlier call opened it.
ErrorHandler:
        iSaveError = iWave
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        FileClose(9)
        If Err.Number = 76 Then 'Path not found
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Folder path not found.--RayEval1-SaveOpdData", , DEFINI.AppName)
            Else
                MsgBox("パスが見つかりません。--RayEval1-SaveOpdData", , DEFINI.AppName)
            End If
        Else
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Unexpected error.--RayEval1-SaveOpdData", , DEFINI.AppName)
            Else
                MsgBox("予期しないエラーが発生しました--RayEval1-SaveOpdData", , DEFINI.AppName)
            End If
        End If

    End Sub

#Region "ReferencedLocalSubroutine"

    ''' <summary>
    ''' Intersects a ray with surface j + 1, where j is fixed at 1, of the temporary system held in
    ''' CvTemv and ThTemv. The start point is X1, Y1 and Z1 shifted by ThTemv(2). The direction A1,
    ''' b1, C1 is copied unchanged to A2, b2, C2, and the intersection goes to X2, Y2, Z2. IER
    ''' becomes 1 when a curved surface is missed.
    ''' </summary>
    Public Sub SKEWXP2(ByRef IW As Object, _
                       ByRef ISSI As Object, _
                       ByRef A1 As Object, _
                       ByRef b1 As Object, _
                       ByRef C1 As Object, _
                       ByRef X1 As Object, _
                       ByRef Y1 As Object, _
                       ByRef Z1 As Object, _
                       ByRef DN0 As Object, _
                       ByRef DM0 As Object, _
                       ByRef DL0 As Object, _
                       ByRef A2 As Object, _
                       ByRef b2 As Object, _
                       ByRef C2 As Object, _
                       ByRef X2 As Object, _
                       ByRef Y2 As Object, _
                       ByRef Z2 As Object, _
                       ByRef IER As Object)

        Dim EPS As Double
        Dim ktyp As Short
        Dim am As Double
        Dim ISO As Short
        Dim RL As String
        EPS = 0.000001#
        ktyp = 20
        RL = "REFL  "
        am = 3.14159265358979
        ISO = 0

        Dim j As Short

        Dim rn1 As Double 'Refractive coeff before the surf
        Dim rn2 As Double 'Refractive coeff on the previous surf
        Dim Ai As Double
        Dim Bi As Double
        Dim Ci As Double
        j = 1
        IER = 0
        rn1 = RnTemv(j, IW)
        rn2 = RnTemv(j + 1, IW)
        If j = DEFINI.Msurf Then rn2 = rn1
        Dim tmp As Double
        tmp = X1 * X1 + Y1 * Y1

        A2 = A1
        b2 = b1
        C2 = C1
        Ai = A2
        Bi = b2
        Ci = C2

        Dim Li As Double
        Dim mi As Double
        Dim ni As Double

        Li = X1
        mi = Y1
        ni = Z1 + ThTemv(j + 1)
        'DN0, DM0, DL0 are the initial values to the direction of this surface
        'Do not change further
        Dim Lk As Double
        Dim mk As Double
        Dim Nk As Double

        Dim G As Double
        ' The direction is flipped when C is negative so that the step parameter is measured along
        ' +Z.
        If Ci >= 0 Then
            Lk = Ai : mk = Bi : Nk = Ci
        Else
            Lk = -Ai : mk = -Bi : Nk = -Ci
        End If

        Dim Sinq As Double
        ' A flat surface is reached by stepping G = -ni/Nk to Z = 0. For example, ni = 5 and Nk =
        ' 0.5 give G = -10.
        If CvTemv(j + 1) = 0.0# Then
            'Plane planr
            G = -ni / Nk
            X2 = Li + (Lk * G)
            Y2 = mi + (mk * G)
            Z2 = 0.0#
        Else
            Dim Cr As Double
            Cr = 1 / CvTemv(j + 1)
            ' For a sphere of radius Cr centred at (0, 0, Cr), Sinq and SQARE solve the ray-sphere
            ' quadratic; a negative SQARE means the ray misses.
            Sinq = -Li * Lk - mi * mk - (ni - Cr) * Nk
            Dim SQARE As Double
            SQARE = -Li * Li - mi * mi - (ni * ni - 2 * Cr * ni) + (Sinq * Sinq)
            If SQARE < 0 Then
                IER = 1
            Else
                SQARE = Sqrt(SQARE)
                ' Flipping the root for a negative radius picks the intersection nearer the
                ' vertex. For example, a ray from the origin along Z with Cr = 10 gives Sinq = 10,
                ' SQARE = 10 and p = 0, a hit at the vertex.
                If Cr < 0.0# Then SQARE = -SQARE
                Dim p As Double
                p = Sinq - SQARE

                X2 = Li + (Lk * p)
                Y2 = mi + (mk * p)
                Z2 = ni + (Nk * p)
                ' A hit exactly on the axis has its Z forced to 0.
                If (X2 = 0.0#) And (Y2 = 0.0#) Then Z2 = 0.0#
            End If
        End If
        ' Keeps C2 within [-1, 1] so it remains a valid cosine.
        If C2 > 1 Then
            C2 = 1
        End If
        If C2 < -1 Then
            C2 = -1
        End If

    End Sub
#End Region

#Region "D3PlotSet2"
    ''' <summary>
    ''' The same preset as the PSF one, but with zoom 0.05, a fixed 31 by 31 wire grid, and
    ''' DEFINI.ZahyoFlag reset to 0.
    ''' </summary>
    Private Sub D3PlotSetOPD()

        DEFINI.AspD3func = 0
        DEFINI.NakimaV = 101
        DEFINI.AspSplineMode = 1
        DEFINI.SplineType = 20
        DEFINI.AspZoomFactor = 0.05
        DEFINI.AspScaleFactor = 1.0#
        DEFINI.DataFuncRenewed = 1
        DEFINI.WireFrameFlag = 2
        DEFINI.D3ColorFlag = 1
        Dim ZahyoFlag As Short
        ZahyoFlag = 0
        DEFINI.ZahyoFlag = 0
        DEFINI.xAlpha = 30.0#
        DEFINI.yBeta = -30.0#
        DEFINI.NwireV = 31
        DEFINI.MwireV = 31

        DEFINI.D3ColorThickN = 1
        DEFINI.D3ColorThickM = 1
        DEFINI.DatALPotFlag = 0

        DEFINI.D3Axis = 0

        DEFINI.D3ColorFlag = 1 'Color-3D plot

    End Sub

#End Region

End Class
