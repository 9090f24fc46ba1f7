' Samples a circular grid of entrance-pupil points for one object point and traces each point
' through the lens. For each ray it stores the pupil position, the image offset from the chief
' ray, a scaled OPD and three more values in the shared ComAnalysis arrays for spot-diagram use.
' SPDwideCheck covers ray-aimed, plain and aplanatic direction-cosine grids, and SPDAplanaCheck
' repeats the plain and aplanatic cases without ray aiming. Both overwrite ComAnalysis.NpupilDev
' with NpupilSPD and report candidate and transmitted ray counts through Npupili(1) and
' Npupilii(1). Both set NoTransFlag to 1 when no ray gets through. MatrixOut_DMTF writes the DMTF
' matrix to a text file, and all three routines use file number 9.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Math
Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form

    Public WithEvents RayObjY4 As System.Windows.Forms.TextBox
    Public WithEvents RayObjY5 As System.Windows.Forms.TextBox

    Private Sub SPDwideCheck(ByRef NoTransFlag As Short)

        ' NoTransFlag is reset first, so a caller sees 1 only when this run found no transmitted
        ' ray.
        NoTransFlag = 0
        Dim XOY0, YOY0, ZOY0 As Double
        Dim JJ, JUMP, II, ISPD, III As Short
        Dim IERRTRACE As Short
        Dim YPupil, XPupil As Double
        Dim NSPDfan, SPDwaveNbrSetMemory As Short
        Dim NSPDfanset As Integer

        IERRTRACE = 0 : II = 0 : III = 0 : JUMP = 0
        Dim NpupilSet As Integer

        ComAnalysis.RayInterFace = 0
        NpupilSet = ComAnalysis.NpupilDev
        ComAnalysis.NpupilDev = ComAnalysis.NpupilSPD
        ' From here on, every grid size comes from NpupilSPD through NpupilDev. NSPDfanset is half
        ' of it and sets the column count; CInt rounds a half to even, so 20 gives 10, 21 gives 10
        ' and 23 gives 12.
        NSPDfanset = CInt(ComAnalysis.NpupilDev / 2)
        RoutG.Text = "スポットダイアグラム"
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The object Y value feeds XOY0, which is the coordinate tested for zero to detect an
        ' on-axis point and added to the aplanatic y pupil position.
        XOY0 = DEFINI.RayObjYV * ComAnalysis.SCY0
        YOY0 = DEFINI.RayObjXV * ComAnalysis.SCY0
        ZOY0 = DEFINI.RayObjZV * ComAnalysis.SCY0
        ' With ray aiming and an object thickness of magnitude at least 1e8, the object point
        ' becomes TempObjHtRate on the first coordinate and zero on the other two.
        If ComAnalysis.RayAiming = 1 And Abs(DEFINI.Th(0)) >= 1.0E+08 Then
            XOY0 = ComAnalysis.TempObjHtRate * ComAnalysis.SCY0
            YOY0 = (0.0#) * ComAnalysis.SCY0 : ZOY0 = (0.0#) * ComAnalysis.SCY0
        End If
        DEFINI.Nstop = ComAnalysis.ASTOP
        SPDwaveNbrSetMemory = ComAnalysis.SPDwaveNbr
        JUMP = 0
        ISPD = 1
        NSPDfan = 0
        ComAnalysis.INDEXofVIGSET = 0
        Dim ObjPupil As Double
        Dim dummyPupil, kPupil As Double
        Dim delyi, delxi, yobliq, xobliq As Double
        Dim xcos As Double
        Dim ycos As Double
        Dim dcos As Double
        Dim yo, zo As Double
        Dim IYII, IXII, IXI, IYI, IRSTOP As Short
        Dim yS, xS As Double
        Dim J, K As Short
        ' INDEXofVIGSET becomes the first index from 1 to 5 whose VigObjV entry exactly equals the
        ' nonzero object value. It stays 0 when nothing matches, when the object value is zero, or
        ' when neither flag allows the search.
        If ComAnalysis.SPDcallFlag = 0 Or ComAnalysis.VigEval = 1 Then
            For JJ = 1 To 5
                If DEFINI.RayObjYV <> 0.0# And ComAnalysis.VigObjV(JJ) = DEFINI.RayObjYV Then
                    ComAnalysis.INDEXofVIGSET = JJ : Exit For
                End If
            Next JJ
        End If

        ' ObjPupil is the sampled pupil radius, and dummyPupil is the grid step, the radius over
        ' half the grid count; radius 10 with NpupilDev 20 gives step 1. Ray aiming uses the clear
        ' aperture of the stop surface. Otherwise SAY1 is used when ASTOP is 0 and SAY0 when it is
        ' not, both scaled by EntPupilScale; the telecentric branches give the same values.
        If ComAnalysis.RayAiming = 1 Then
            ObjPupil = DEFINI.Clap(ComAnalysis.ASTOP)
            dummyPupil = ObjPupil / (0.5 * ComAnalysis.NpupilDev)
        ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP = 0 Then
            ObjPupil = ComAnalysis.SAY1 * ComAnalysis.EntPupilScale
            dummyPupil = ObjPupil / (0.5 * ComAnalysis.NpupilDev)
        ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP <> 0 Then
            ObjPupil = ComAnalysis.SAY0 * ComAnalysis.EntPupilScale
            dummyPupil = ObjPupil / (0.5 * ComAnalysis.NpupilDev)
        ElseIf ComAnalysis.ASTOP = 0 Then
            ObjPupil = ComAnalysis.SAY1 * ComAnalysis.EntPupilScale
            dummyPupil = ObjPupil / (0.5 * ComAnalysis.NpupilDev)
        Else
            ObjPupil = ComAnalysis.SAY0 * ComAnalysis.EntPupilScale
            dummyPupil = ObjPupil / (0.5 * ComAnalysis.NpupilDev)
        End If

        ' Aplanatic aiming applies only without ray aiming and with ObjNA above 0.1. The grid then
        ' steps through direction cosines between the Lo and Up limits, with each span divided by
        ' NpupilDev.
        If ComAnalysis.RayAiming = 1 Then
        ElseIf ComAnalysis.AplanaticAiming = 1 And ComAnalysis.ObjNA > 0.1 Then
            ycos = ComAnalysis.YcosLo : yobliq = ComAnalysis.YcosUp : xcos = ComAnalysis.XcosLo : xobliq = ComAnalysis.XcosUp
            delyi = (yobliq - ycos) / ComAnalysis.NpupilDev : delxi = (xobliq - xcos) / ComAnalysis.NpupilDev
        End If
        IYII = 1 : IXII = 0 : IXI = 0
        ' Starting half a step before the edge puts the first row at -ObjPupil + step/2, so radius
        ' 10 and step 1 give rows at -9.5, -8.5 ... 9.5. In the aplanatic case the row cosine
        ' starts half a step below YcosLo and the column cosine half a step below zero.
        If ComAnalysis.RayAiming = 1 Then
            yS = -ObjPupil - dummyPupil * 0.5
        ElseIf ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
            yS = -ObjPupil - dummyPupil * 0.5
        Else
            xS = ycos - delyi * 0.5
            YPupil = -delxi * 0.5
        End If

        For J = 1 To ComAnalysis.NpupilDev
            If ComAnalysis.RayAiming = 1 Then
                yS = yS + dummyPupil : XPupil = -dummyPupil * 0.5
                ' For an on-axis object (XOY0 zero), rows stop once yS turns positive, so only the
                ' lower half of the pupil is traced.
                If XOY0 = 0.0# And yS > 0.0# Then Exit For
            ElseIf ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                yS = yS + dummyPupil : XPupil = -dummyPupil * 0.5
                If XOY0 = 0.0# And yS > 0.0# Then Exit For
            Else
                xS = xS + delyi : YPupil = -delxi * 0.5
                If XOY0 = 0.0# And xS > 0.0# Then Exit For
            End If
            ' Columns start at -step/2 and advance one step at a time, so only x values from
            ' step/2 upward are sampled, such as 0.5, 1.5 ... 9.5. A column past ObjPupil ends the
            ' row.
            For K = 1 To NSPDfanset
                If ComAnalysis.RayAiming = 1 Then
                    XPupil = XPupil + dummyPupil : If XPupil > ObjPupil Then Exit For
                ElseIf ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                    XPupil = XPupil + dummyPupil : If XPupil > ObjPupil Then Exit For
                Else
                    YPupil = YPupil + delxi : If YPupil > xobliq Then Exit For
                    ' dcos is the third direction cosine, sqrt(1 - L² - M²), and a pair outside
                    ' the unit circle ends the row. The cosines are then projected onto the plane
                    ' at distance Th(0)+EntPupil and offset by the object coordinates; for
                    ' example, distance 100 with cosines 0.1 and 0 gives dcos ≈ 0.995 and yS ≈
                    ' 10.05 plus XOY0.
                    dcos = 1 - (xS ^ 2 + YPupil ^ 2) : If dcos < 0.0# Then Exit For
                    dcos = Sqrt(dcos) : If DEFINI.Th(0) + ComAnalysis.EntPupil < 0.0# Then dcos = -dcos
                    yS = (DEFINI.Th(0) + ComAnalysis.EntPupil) * xS / dcos + XOY0
                    XPupil = (DEFINI.Th(0) + ComAnalysis.EntPupil) * YPupil / dcos + YOY0
                End If
                ' Points outside radius ObjPupil are skipped without taking a slot, and aplanatic
                ' points are clipped by the same radius.
                kPupil = Sqrt(XPupil * XPupil + yS * yS) : If kPupil > ObjPupil Then GoTo J250
                ' IXII counts every point inside the circle and indexes the result arrays, while
                ' IXI counts only rays that trace through. Slot 0 and IPupilMemory start at 0.
                IXII = IXII + 1
                ComAnalysis.SpdMemory(IXII, 0) = 0.0#
                ComAnalysis.IPupilMemory(IXII) = 0
                If ComAnalysis.RayAiming = 1 Then
                    '光線屈折が入っていない場合は瞳座標を入れておく
                    IRSTOP = 0
                    ' yo and zo keep the grid point. For RayAimingEasy 0 or 1, yS and XPupil then
                    ' take the aimed position relative to PlaneYeCt and PlaneXeCt; otherwise they
                    ' take what RayStopEP returns.
                    yo = yS : zo = XPupil
                    '屈折がバンドルする場合があるのでそれをやっておく
                    If ComAnalysis.RayAimingEasy = 0 Or ComAnalysis.RayAimingEasy = 1 Then
                        Dim I As Short = 1
                        ComAnalysis.RayStop(I, XOY0, YOY0, ZOY0, yo, zo, IRSTOP, NSPDfan)
                        yS = ComAnalysis.PlaneYe - ComAnalysis.PlaneYeCt
                        XPupil = ComAnalysis.PlaneXe - ComAnalysis.PlaneXeCt
                    Else
                        Call RayStopEP(yo, zo, yS, XPupil, IRSTOP)
                    End If
                End If
                JUMP = 1 : IYI = 0
                If ComAnalysis.RayAiming = 1 Then

                ElseIf ComAnalysis.IncidentTelecen = 1 Then
                    yobliq = yS : yo = yS : zo = XPupil
                Else
                    yobliq = yS : yo = yS : zo = XPupil
                End If
                ' A nonzero VigCheck result puts -1 in both IERRAY entries and skips the trace,
                ' keeping the grid coordinates for storage.
                If NMinterface.VigCheck(ObjPupil, XOY0, yo, zo) <> 0 Then
                    ComAnalysis.IERRAY(1) = -1 : ComAnalysis.IERRAY(2) = -1 : yS = yo : XPupil = zo : GoTo J180
                End If
                ComAnalysis.OPDcalFlag = 0
                If ComAnalysis.RayAiming = 1 Then '2014/9/19

                    ' Under ray aiming, TSKEW runs only when IRSTOP came back 0. The grid
                    ' coordinates are then restored, so the stored pupil position is the grid
                    ' point rather than the aimed one.
                    If IRSTOP = 0 Then
                        Call TSKEW(IYII, JUMP, XOY0, YOY0, ZOY0, yS, XPupil, ISPD, NSPDfan)
                    End If
                    yS = yo : XPupil = zo
                Else
                    Call TSKEW(IYII, JUMP, XOY0, YOY0, ZOY0, yobliq, XPupil, ISPD, NSPDfan)
                End If
J180:
                ' A failed ray stores its IERRAY(2) code in slot 0 and in IPupilMemory, plus its
                ' pupil position. It gets no image data and is not counted in IXI.
                If ComAnalysis.IERRAY(1) <> 0 Then
                    ComAnalysis.SpdMemory(IXII, 0) = ComAnalysis.IERRAY(2) : ComAnalysis.IPupilMemory(IXII) = ComAnalysis.IERRAY(2)
                    ComAnalysis.PupilMemory(IXII, 1) = yS : ComAnalysis.PupilMemory(IXII, 2) = XPupil
                    GoTo J250
                End If

                IXI = IXI + 1
                ' Slots 1-2 hold the pupil position, and slots 3-4 the Msurf row of DataMemory
                ' minus ChiefMemory. Slot 5 holds OPDval times 1000 over the wavelength of
                ' WaveNbrV, and slots 6-8 hold columns 10-12 of the Msurf row; all are read after
                ' TSKEW returns.
                ComAnalysis.SpdMemory(IXII, 1) = yS
                ComAnalysis.SpdMemory(IXII, 2) = XPupil
                ComAnalysis.SpdMemory(IXII, 3) = _
                 DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                ComAnalysis.SpdMemory(IXII, 4) = _
                 DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
                ComAnalysis.SpdMemory(IXII, 5) = ComAnalysis.OPDval * 1000 / ComAnalysis.WaveLen(DEFINI.WaveNbrV)
                'LINDATA Update 10/04/30
                ComAnalysis.SpdMemory(IXII, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                ComAnalysis.SpdMemory(IXII, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                ComAnalysis.SpdMemory(IXII, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)
                '2008/2/10
                ComAnalysis.PupilMemory(IXII, 1) = yS : ComAnalysis.PupilMemory(IXII, 2) = XPupil

J250:       Next K
        Next J

        II = IXII : III = IXI

        ' Npupili(1) gets the count of grid points inside the pupil, and Npupilii(1) the count
        ' that traced through.
        ComAnalysis.Npupili(1) = II : ComAnalysis.Npupilii(1) = III

        ' PupilPosition and PupilShift stay 0 under ray aiming and for a non-telecentric ASTOP of
        ' 0. A telecentric ASTOP of 0 shifts by XOY0, and any nonzero ASTOP uses EntPupil and
        ' PlaneYeCt.
        ComAnalysis.PupilPosition = 0.0# : ComAnalysis.PupilShift = 0.0#
        If ComAnalysis.RayAiming = 1 Then
        ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP = 0 Then
            ComAnalysis.PupilShift = XOY0
        ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP <> 0 Then
            ComAnalysis.PupilPosition = ComAnalysis.EntPupil
            ComAnalysis.PupilShift = ComAnalysis.PlaneYeCt
        ElseIf ComAnalysis.ASTOP <> 0 Then
            ComAnalysis.PupilPosition = ComAnalysis.EntPupil
            ComAnalysis.PupilShift = ComAnalysis.PlaneYeCt
        End If
        ComAnalysis.PupilRadius = ObjPupil

        ' With no transmitted ray, the flag is set, the default cursor is restored and file 9 is
        ' closed.
        If III <= 0 Then
            NoTransFlag = 1
            MsgBox("透過光線がありません（spdwidecheck)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Cursor.Current = System.Windows.Forms.Cursors.Default
            FileClose(9) : Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Follows the same sampling and storage as SPDwideCheck, but without ray aiming or the
    ''' distant-object override. X takes the place of XOY0, and VigCheck and TSKEW receive the
    ''' unaimed grid coordinates directly.
    ''' </summary>
    Private Sub SPDAplanaCheck(ByRef NoTransFlag As Short)

        NoTransFlag = 0
        Dim JUMP, II, ISPD, III As Short
        Dim IERRTRACE As Short
        Dim YPupil, XPupil As Double
        Dim NSPDfan, SPDwaveNbrSetMemory As Short
        Dim NSPDfanset As Integer

        IERRTRACE = 0 : II = 0 : III = 0 : JUMP = 0
        Dim NpupilSet As Integer

        ComAnalysis.RayInterFace = 0
        NpupilSet = ComAnalysis.NpupilDev
        ComAnalysis.NpupilDev = ComAnalysis.NpupilSPD
        NSPDfanset = CInt(ComAnalysis.NpupilDev / 2)
        RoutG.Text = "スポットダイアグラム"
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim X, YOY0, ZOY0 As Double
        X = DEFINI.RayObjYV * ComAnalysis.SCY0
        YOY0 = DEFINI.RayObjXV * ComAnalysis.SCY0
        ZOY0 = DEFINI.RayObjZV * ComAnalysis.SCY0
        DEFINI.Nstop = ComAnalysis.ASTOP
        SPDwaveNbrSetMemory = ComAnalysis.SPDwaveNbr
        JUMP = 0
        ISPD = 1
        NSPDfan = 0
        ComAnalysis.INDEXofVIGSET = 0
        Dim ObjPupil, dummyPupil, yobliq, xobliq, delyi, delxi As Double
        Dim yS, xS, xcos, ycos, dcos, kPupil As Double
        Dim IYII, IXII, IXI, IYI As Short
        Dim J, K As Short
        Dim JJ As Short
        If ComAnalysis.SPDcallFlag = 0 Or ComAnalysis.VigEval = 1 Then
            For JJ = 1 To 5
                If DEFINI.RayObjYV <> 0.0# And ComAnalysis.VigObjV(JJ) = DEFINI.RayObjYV Then
                    ComAnalysis.INDEXofVIGSET = JJ : Exit For
                End If
            Next JJ
        End If

        ' Uses the same radius and step choice as SPDwideCheck, minus the clear-aperture case.
        If ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP = 0 Then
            ObjPupil = ComAnalysis.SAY1 * ComAnalysis.EntPupilScale
            dummyPupil = ObjPupil / (0.5 * ComAnalysis.NpupilDev)
        ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP <> 0 Then
            ObjPupil = ComAnalysis.SAY0 * ComAnalysis.EntPupilScale
            dummyPupil = ObjPupil / (0.5 * ComAnalysis.NpupilDev)
        ElseIf ComAnalysis.ASTOP = 0 Then
            ObjPupil = ComAnalysis.SAY1 * ComAnalysis.EntPupilScale
            dummyPupil = ObjPupil / (0.5 * ComAnalysis.NpupilDev)
        Else
            ObjPupil = ComAnalysis.SAY0 * ComAnalysis.EntPupilScale
            dummyPupil = ObjPupil / (0.5 * ComAnalysis.NpupilDev)
        End If
        If ComAnalysis.AplanaticAiming = 1 And ComAnalysis.ObjNA > 0.1 Then
            ycos = ComAnalysis.YcosLo : yobliq = ComAnalysis.YcosUp : xcos = ComAnalysis.XcosLo : xobliq = ComAnalysis.XcosUp
            delyi = (yobliq - ycos) / ComAnalysis.NpupilDev : delxi = (xobliq - xcos) / ComAnalysis.NpupilDev
        End If
        IYII = 1 : IXII = 0 : IXI = 0
        If ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
            yS = -ObjPupil - dummyPupil * 0.5
        Else
            xS = ycos - delyi * 0.5
            YPupil = -delxi * 0.5
        End If
        ' Rows and columns follow the same half-pupil layout as SPDwideCheck, and X decides the
        ' on-axis early exit.
        For J = 1 To ComAnalysis.NpupilDev
            If ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                yS = yS + dummyPupil : XPupil = -dummyPupil * 0.5
                If X = 0.0# And yS > 0.0# Then Exit For
            Else
                xS = xS + delyi : YPupil = -delxi * 0.5
                If X = 0.0# And xS > 0.0# Then Exit For
            End If
            For K = 1 To NSPDfanset
                If ComAnalysis.AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1 Then
                    XPupil = XPupil + dummyPupil : If XPupil > ObjPupil Then Exit For
                Else
                    YPupil = YPupil + delxi : If YPupil > xobliq Then Exit For
                    dcos = 1 - (xS ^ 2 + YPupil ^ 2) : If dcos < 0.0# Then Exit For
                    dcos = Sqrt(dcos) : If DEFINI.Th(0) + ComAnalysis.EntPupil < 0.0# Then dcos = -dcos
                    yS = (DEFINI.Th(0) + ComAnalysis.EntPupil) * xS / dcos + X
                    XPupil = (DEFINI.Th(0) + ComAnalysis.EntPupil) * YPupil / dcos + YOY0
                End If
                kPupil = Sqrt(XPupil * XPupil + yS * yS) : If kPupil > ObjPupil Then GoTo J250
                IXII = IXII + 1
                ComAnalysis.SpdMemory(IXII, 0) = 0.0#
                ComAnalysis.IPupilMemory(IXII) = 0
                JUMP = 1 : IYI = 0
                If ComAnalysis.IncidentTelecen = 1 Then
                    yobliq = yS
                Else
                    yobliq = yS
                End If
                ComAnalysis.OPDcalFlag = 0
                ' VigCheck gets yS and XPupil, which are the same values later passed to TSKEW and
                ' stored.
                If NMinterface.VigCheck(ObjPupil, X, yS, XPupil) <> 0 Then
                    ComAnalysis.IERRAY(1) = -1 : ComAnalysis.IERRAY(2) = -1 : GoTo J180
                End If
                Call TSKEW(IYII, JUMP, X, YOY0, ZOY0, yobliq, XPupil, ISPD, NSPDfan)
J180:
                If ComAnalysis.IERRAY(1) <> 0 Then
                    ComAnalysis.SpdMemory(IXII, 0) = ComAnalysis.IERRAY(2) : ComAnalysis.IPupilMemory(IXII) = ComAnalysis.IERRAY(2)
                    ComAnalysis.PupilMemory(IXII, 1) = yS : ComAnalysis.PupilMemory(IXII, 2) = XPupil : GoTo J250
                End If
                ' The slot layout matches SPDwideCheck: pupil position, offset from the chief ray,
                ' scaled OPD, then columns 10-12 of the Msurf row.
                IXI = IXI + 1
                ComAnalysis.SpdMemory(IXII, 1) = yS
                ComAnalysis.SpdMemory(IXII, 2) = XPupil
                ComAnalysis.SpdMemory(IXII, 3) = _
                 DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
                ComAnalysis.SpdMemory(IXII, 4) = _
                 DEFINI.DataMemory(DEFINI.Msurf, 2) - DEFINI.ChiefMemory(2)
                ComAnalysis.SpdMemory(IXII, 5) = ComAnalysis.OPDval * 1000 / ComAnalysis.WaveLen(DEFINI.WaveNbrV)
                'LINDATA Update 10/04/30
                ComAnalysis.SpdMemory(IXII, 6) = DEFINI.DataMemory(DEFINI.Msurf, 10)
                ComAnalysis.SpdMemory(IXII, 7) = DEFINI.DataMemory(DEFINI.Msurf, 11)
                ComAnalysis.SpdMemory(IXII, 8) = DEFINI.DataMemory(DEFINI.Msurf, 12)

                '2008/2/10
                ComAnalysis.PupilMemory(IXII, 1) = yS : ComAnalysis.PupilMemory(IXII, 2) = XPupil
J250:       Next K
        Next J
        II = IXII : III = IXI
        ComAnalysis.Npupili(1) = II : ComAnalysis.Npupilii(1) = III
        ComAnalysis.PupilPosition = 0.0# : ComAnalysis.PupilShift = 0.0#
        ' Pupil position and shift follow SPDwideCheck's rules, minus the ray-aiming case.
        If ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP = 0 Then
            ComAnalysis.PupilShift = X
        ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP <> 0 Then
            ComAnalysis.PupilPosition = ComAnalysis.EntPupil
            ComAnalysis.PupilShift = ComAnalysis.PlaneYeCt
        ElseIf ComAnalysis.ASTOP <> 0 Then
            ComAnalysis.PupilPosition = ComAnalysis.EntPupil
            ComAnalysis.PupilShift = ComAnalysis.PlaneYeCt
        End If
        ComAnalysis.PupilRadius = ObjPupil

        ' The no-ray exit matches SPDwideCheck, with its own message.
        If III <= 0 Then
            NoTransFlag = 1
            MsgBox("透過光線がありません（spdaplanacheck)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Cursor.Current = System.Windows.Forms.Cursors.Default
            FileClose(9) : Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Writes ComAnalysis.DMTF, NfftGrid rows by NfftGrid columns, to DMTFmatrix.txt under
    ''' SavePath. Output mode replaces any earlier file, and the data follow a header of LensHeadder
    ''' and a title line.
    ''' </summary>
    Private Sub MatrixOut_DMTF()

        On Error GoTo PRO_Error
        Dim i, k As Short
        Dim j As String
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' File number 9 is the same number the spot routines close when no ray transmits.
        FileOpen(9, DEFINI.SavePath & "\DMTFmatrix.txt", OpenMode.Output)
        j = DEFINI.LensHeadder & vbNewLine & "FFT実行後のDMTF行列"
        PrintLine(9, j)
        For i = 1 To ComAnalysis.NfftGrid

            k = i
            ' Each row starts with "m=" and its index right-aligned in four characters: "##0"
            ' turns 7 into "7", and "@@@@" pads it to "   7".
            j = "m=" & VB6.Format(VB6.Format(k, "##0"), "@@@@")
            Print(9, j)
            Dim SerialSum As Double
            Dim L As Short
            For L = 1 To ComAnalysis.NfftGrid
                SerialSum = ComAnalysis.DMTF(i, L)
                ' Each value is written in 0.000E+00 form, right-aligned in twelve characters, so
                ' 0.01234 becomes "   1.234E-02". Print keeps the row on one line, and PrintLine
                ' ends it after the last column.
                j = VB6.Format(SerialSum, "0.000E+00")
                j = VB6.Format(j, "@@@@@@@@@@@@")
                If L = ComAnalysis.NfftGrid Then
                    PrintLine(9, j)
                Else
                    Print(9, j)
                End If
            Next L
        Next i
        FileClose(9)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub

' Any error closes the file, restores the cursor and shows the error message; a partly written
' file can remain.
PRO_Error:
        FileClose(9)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, DEFINI.AppName)
    End Sub

End Class
