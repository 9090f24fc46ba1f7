' Traces a meridional (Y-Z) and a sagittal (X-Z) ray fan for one field point, for each wavelength.
' For every ray it stores the image-surface offsets and angle differences from the chief ray,
' error codes, image-direction flags and a longitudinal intercept. The flow is: place the object
' point, take the fan limits, trace the chief ray with ChiefTrace, keep its Ray(Msurf, 0..12) row
' in ChiefMemory, then trace each fan ray with TSKEW. TSKEW reports through the module-level Ray,
' IERRAY and ImageDirectionCheck, so each result is copied right after its call. RayInterFace is
' changed during the trace and restored only on a normal exit.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module ComAnalysis

#Region "Dummys"

#End Region

#Region "Fan Spot & Grid"
    Public Sub RayFanAplanatic(ByRef Object_Renamed As Form, ByRef NumOrGraph As Object, ByRef iFanField As Object)
        ' Ray trace for Fan Plot
        ' Dec.13'05
        Dim i, j, jX, J1, k, SF As Short

        Dim ChMemyobj, ChMemxobj, ChMemzobj, YEDGE, EYE, XEDGE, EXE As Double
        Dim YCDIF, YHTS, T4P As Double
        Dim YTOPS, YCREF As Double 'Dee.19 ,09
        Dim YCSTEP, YCEDGE As Double
        Dim YDIFF, YCRFLX, XHTS As Double
        Dim YCAIM, XCAIM, XCREF, XCSTEP, XCEDGE, CUF As Double
        Dim YCSTEPX, XCSTEPX, CUFX As Double
        Dim YCOBJ, XCOBJ, YCTANC, YCTANR, XCTANC, XCTANR As Double
        '     Checking Aplanatic Aiming
        tempRayInterFace = RayInterFace
        ' The object point lies on the Y axis only, and the ChMem copies scale it by SCY0 before
        ' tracing.
        DEFINI.RayObjYV = FanObjYV(iFanField)
        DEFINI.RayObjXV = 0.0#
        DEFINI.RayObjZV = 0.0#
        RayObjYtemp = DEFINI.RayObjYV
        RayObjXtemp = DEFINI.RayObjXV
        ChMemyobj = DEFINI.RayObjYV * SCY0
        ChMemxobj = DEFINI.RayObjXV * SCY0
        ChMemzobj = DEFINI.RayObjZV * SCY0


        ' Val turns a blank box into 0, so an empty count falls back to 11 (Y) or 6 (X). A
        ' negative count shows a message, returns focus to the box and exits before any ray is
        ' traced.
        If NumOrGraph = 0 Then
            DefocusZ = Val(RayEval2.Parm1Box.Text) ' Nov.9,'95
            RayYloV = Val(RayEval2.RayYloBox.Text)
            RayYupV = Val(RayEval2.RayYupBox.Text)
            RayYNbrV = Val(RayEval2.RayYNbrBox.Text)
            If RayYNbrV < 0 Then
                If Language = "ENG" Then
                    MsgBox("Invalid Nbr of rays.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("光線本数が不適切です", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                RayEval2.RayYNbrBox.Focus()
                Exit Sub
            End If
            If RayYNbrV = 0 Then RayYNbrV = 11
            RayXloV = Val(RayEval2.RayXloBox.Text)
            RayXupV = Val(RayEval2.RayXupBox.Text)
            RayXNbrV = Val(RayEval2.RayXNbrBox.Text)
            If RayXNbrV < 0 Then
                If Language = "ENG" Then
                    MsgBox("Invalid Nbr of rays.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("光線本数が不適切です", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                RayEval2.RayXNbrBox.Focus()
                Exit Sub
            End If
            If RayXNbrV = 0 Then RayXNbrV = 6
        ElseIf NumOrGraph = 1 Then  'RayEval2G
            DefocusZ = Val(RayEval2G.Parm1Box.Text) ' Nov.9,'95
            RayYloV = -1.0#
            RayYupV = 1.0#
            RayYNbrV = 21
            RayXloV = 0.0#
            RayXupV = 1.0#
            RayXNbrV = 11
        End If

        'Find Edge Ray Displacement
        If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
            If IncidentTelecen = 1 And ASTOP = 0 Then
                YEDGE = ChMemyobj + RayYloV * SAY1
                EYE = ChMemyobj + RayYupV * SAY1
                XEDGE = ChMemxobj + RayXloV * SAY1
                EXE = ChMemxobj + RayXupV * SAY1
            ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
                YEDGE = RayYloV * SAY0
                EYE = RayYupV * SAY0
                XEDGE = RayXloV * SAY0
                EXE = RayXupV * SAY0
            ElseIf ASTOP = 0 Then 'Not Tele-use AP edge to Pupil
                YEDGE = RayYloV * SAY1
                EYE = RayYupV * SAY1
                XEDGE = RayXloV * SAY1
                EXE = RayXupV * SAY1
            Else
                YEDGE = RayYloV * SAY0
                EYE = RayYupV * SAY0
                XEDGE = RayXloV * SAY0
                EXE = RayXupV * SAY0
            End If
        End If
        tempRayInterFace = RayInterFace
        RayInterFace = 1 '6-b)  Plot Y-Z Plane Anyway
        DEFINI.Nstop = ASTOP
        ICENT = 1
        YHTS = 0.0#
        k = 1
        YCAIM = 0.0#
        XCAIM = 0.0#
        SF = 1
        ' The chief ray uses zero aim, SF 1 and k 1. On failure RayInterFace becomes 11 and the
        ' sub returns without restoring the saved value.
        Call ChiefTrace(ChMemyobj, ChMemxobj, ChMemzobj, SF, YCAIM, XCAIM, k)
        If ChiefRayError <> 0 Then
            RayInterFace = 11
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        ' yIMG and xIMG are reused inside the fan loops, so the chief-ray image values are kept in
        ' the *1 copies here.
        yIMG1 = yIMG
        xIMG1 = xIMG
        TFS1 = TFS
        SFS1 = SFS
        DIST1 = DIST
        SphereImY1 = SphereImY
        SphereImR1 = SphereImR
        OPLchief1 = OPLchief
        PlaneYeCt1 = PlaneYeCt
        ' Every fan result is a difference from this row. Indices 1 and 2 are used as Y and X
        ' positions and 4 and 5 as angles in degrees, converted with Pi/180 below.
        For i = 0 To 12
            ChiefMemory(i) = Ray(Msurf, i)
        Next i
        If AplanaticAiming = 1 And ObjNA > 0.1 Then
            ' The edges become direction cosines, with each side scaled on its own half-span so
            ' the pupil may be asymmetric, e.g. Cen 0.1, Up 0.4, Lo -0.2 with limits -1..1 give
            ' EYE 0.4 and YEDGE -0.2.
            Call AplanaticRef(ChMemyobj, ChMemxobj, ChMemzobj, YcosUp, YcosLo, XcosUp, XcosLo, YcosCen, XcosCen, Ycos0X)
            YEDGE = YcosCen + RayYloV * (YcosCen - YcosLo)
            EYE = YcosCen + RayYupV * (YcosUp - YcosCen)
            XEDGE = XcosCen + RayXloV * (XcosCen - XcosLo)
            EXE = XcosCen + RayXupV * (XcosUp - XcosCen)
        End If
        RayInterFace = 0 ' 6-b)  Plot X-Z Plane
        DEFINI.Nstop = ASTOP
        ' Fan rays are traced with the current wavelength number as SF, YHTS 1 and k 0, unlike the
        ' chief-ray call.
        SF = DEFINI.WaveNbrV
        YHTS = 1.0#
        J1 = 1
        k = 0
        ' i is both the wavelength passed to TSKEW and the second index of the stored results.
        For i = 1 To DEFINI.Nwave
            If AplanaticAiming = 0 Or ObjNA <= 0.1 Then

                ' Start For Y-Z Plane
                ' Fans run from the upper edge down. With the graph defaults (-1..1, 21 rays) the
                ' step is 0.1, so j = 1 is +1 and j = 21 is -1.
                If RayYNbrV > 1 Then
                    ' YTOPS steps in edge units and YDIFF in relative units. With a single ray
                    ' both are 0, so the one ray sits at the upper edge.
                    YTOPS = (EYE - YEDGE) / (RayYNbrV - 1)
                    YDIFF = (RayYupV - RayYloV) / (RayYNbrV - 1)
                Else
                    YTOPS = 0 : YDIFF = 0
                End If
                For j = 1 To RayYNbrV
                    YFanYreL(j) = RayYupV - (j - 1) * YDIFF
                    YCREF = EYE - (j - 1) * YTOPS
                    YCRFLX = YCREF
                    ' An aim that is exactly or nearly axial is nudged to 1e-5 before tracing, but
                    ' YFanYref still records the unclamped YCREF. The X fan below has no such
                    ' clamp.
                    If Math.Abs(YCRFLX) < 1.0E-05 Then YCRFLX = 1.0E-05
                    XHTS = 0.0#
                    ImageDirectionCheck = 0
                    Call TSKEW(i, YHTS, ChMemyobj, ChMemxobj, ChMemzobj, YCRFLX, XHTS, J1, k)
                    FanYimgDirChk(iFanField, i, j) = ImageDirectionCheck
                    FanYErCode(iFanField, i, j) = IERRAY(1)
                    FanYErSurf(iFanField, i, j) = IERRAY(2)
                    YFanYref(j) = YCREF
                    YFanXref(j) = 0.0#
                    ' The Y fan stays in the Y-Z plane, so its X deviations are stored as 0 rather
                    ' than traced values.
                    YFanDY(iFanField, i, j) = Ray(Msurf, 1) - ChiefMemory(1)
                    YFanDYA(iFanField, i, j) = Ray(Msurf, 4) - ChiefMemory(4)
                    YFanDX(iFanField, i, j) = 0.0#
                    YFanDXA(iFanField, i, j) = 0.0#

                    YCOBJ = ChiefMemory(1)
                    yIMG = Ray(Msurf, 1)
                    YCTANC = System.Math.Tan(ChiefMemory(4) * Pi() / 180)
                    YCTANR = System.Math.Tan(Ray(Msurf, 4) * Pi() / 180)
                    YFanLAY(iFanField, i, j) = 0.0#
                    ' This is where the ray meets the chief ray along the axis from Msurf: the
                    ' height offset over the slope difference, negated. For an offset of 0.02 and
                    ' tanR-tanC of -0.01, LAY is 2. Parallel rays keep 0.
                    If YCTANR <> YCTANC Then YFanLAY(iFanField, i, j) = -(yIMG - YCOBJ) / (YCTANR - YCTANC)
                Next j

                ' Start For X-Z Plane
                If RayXNbrV > 1 Then
                    T4P = (EXE - XEDGE) / (RayXNbrV - 1)
                    YCDIF = (RayXupV - RayXloV) / (RayXNbrV - 1) 'spacing for X-Z
                Else
                    T4P = 0 : YCDIF = 0
                End If
                For jX = 1 To RayXNbrV
                    ' Sagittal rays aim with zero Y, so only XCREF varies across the fan.
                    YCREF = 0.0#
                    XFanXreL(jX) = RayXupV - (jX - 1) * YCDIF
                    XCREF = EXE - (jX - 1) * T4P
                    ImageDirectionCheck = 0
                    Call TSKEW(i, YHTS, ChMemyobj, ChMemxobj, ChMemzobj, YCREF, XCREF, J1, k)
                    FanXimgDirChk(iFanField, i, jX) = ImageDirectionCheck
                    FanXErCode(iFanField, i, jX) = IERRAY(1)
                    FanXErSurf(iFanField, i, jX) = IERRAY(2)
                    XFanYref(jX) = 0.0#
                    XFanXref(jX) = XCREF
                    XFanDY(iFanField, i, jX) = Ray(Msurf, 1) - ChiefMemory(1)
                    XFanDYA(iFanField, i, jX) = Ray(Msurf, 4) - ChiefMemory(4)
                    XFanDX(iFanField, i, jX) = Ray(Msurf, 2) - ChiefMemory(2)
                    XFanDXA(iFanField, i, jX) = Ray(Msurf, 5) - ChiefMemory(5)

                    XCOBJ = ChiefMemory(2)
                    xIMG = Ray(Msurf, 2)
                    XCTANC = System.Math.Tan(ChiefMemory(5) * Pi() / 180)
                    XCTANR = System.Math.Tan(Ray(Msurf, 5) * Pi() / 180)
                    XFanLAX(iFanField, i, jX) = 0.0#
                    ' This is the X-Z counterpart of LAY, built from the X offset (index 2) and
                    ' the X angles (index 5).
                    If XCTANR <> XCTANC Then XFanLAX(iFanField, i, jX) = -(xIMG - XCOBJ) / (XCTANR - XCTANC)
                Next jX
            End If
            If AplanaticAiming = 1 And ObjNA > 0.1 Then
                ' Start For Y-Z Plane
                If RayYNbrV > 1 Then
                    YTOPS = (EYE - YEDGE) / (RayYNbrV - 1)
                    YDIFF = (RayYupV - RayYloV) / (RayYNbrV - 1)
                Else
                    YTOPS = 0 : YDIFF = 0
                End If
                For j = 1 To RayYNbrV
                    YFanYreL(j) = RayYupV - (j - 1) * YDIFF
                    YCSTEP = EYE - (j - 1) * YTOPS
                    XCSTEP = 0.0#
                    ' Here the aim is a direction cosine, and CUF is its third cosine.
                    ' XCSTEP²+YCSTEP² must not exceed 1 for the square root.
                    CUF = Math.Sqrt(1.0# - (XCSTEP ^ 2 + YCSTEP ^ 2))
                    If Th(0) + EntPupil < 0.0# Then CUF = -CUF
                    ' The cosine becomes a height at the entrance pupil: distance times YCSTEP/CUF
                    ' plus the object height. For YCSTEP 0.6, CUF 0.8 and distance 100 this gives
                    ' 75. When the distance is negative CUF is negated too, so the height keeps
                    ' the sign of YCSTEP.
                    YCEDGE = (Th(0) + EntPupil) * YCSTEP / CUF + ChMemyobj
                    ' A fan position of zero is pinned exactly onto the chief ray, and its label
                    ' is set to exactly 0.
                    If Math.Abs(YFanYreL(j)) < 1.0E-06 Then
                        YCEDGE = 0.0#
                        YFanYreL(j) = 0.0#
                    End If
                    XCEDGE = 0.0#
                    ImageDirectionCheck = 0
                    Call TSKEW(i, YHTS, ChMemyobj, ChMemxobj, ChMemzobj, YCEDGE, XCEDGE, J1, k)
                    FanYimgDirChk(iFanField, i, j) = ImageDirectionCheck
                    FanYErCode(iFanField, i, j) = IERRAY(1)
                    FanYErSurf(iFanField, i, j) = IERRAY(2)
                    YFanYref(j) = YCEDGE
                    YFanXref(j) = 0.0#
                    YFanDY(iFanField, i, j) = Ray(Msurf, 1) - ChiefMemory(1)
                    YFanDYA(iFanField, i, j) = Ray(Msurf, 4) - ChiefMemory(4)
                    YFanDX(iFanField, i, j) = 0.0#
                    YFanDXA(iFanField, i, j) = 0.0#

                    YCOBJ = ChiefMemory(1)
                    yIMG = Ray(Msurf, 1)
                    YCTANC = System.Math.Tan(ChiefMemory(4) * Pi() / 180)
                    YCTANR = System.Math.Tan(Ray(Msurf, 4) * Pi() / 180)
                    YFanLAY(iFanField, i, j) = 0.0#
                    If YCTANR <> YCTANC Then YFanLAY(iFanField, i, j) = -(yIMG - YCOBJ) / (YCTANR - YCTANC)
                Next j

                ' Start For X-Z Plane
                If RayXNbrV > 1 Then
                    T4P = (EXE - XEDGE) / (RayXNbrV - 1)
                    YCDIF = (RayXupV - RayXloV) / (RayXNbrV - 1) 'spacing for X-Z
                Else
                    T4P = 0 : YCDIF = 0
                End If
                For jX = 1 To RayXNbrV
                    XFanXreL(jX) = RayXupV - (jX - 1) * YCDIF
                    ' Ycos0X from AplanaticRef only enters CUFX. The Y aim handed to TSKEW is
                    ' still 0.
                    YCSTEPX = Ycos0X
                    XCSTEPX = EXE - (jX - 1) * T4P
                    CUFX = Math.Sqrt(1.0# - (YCSTEPX ^ 2 + XCSTEPX ^ 2))
                    If Th(0) + EntPupil < 0.0# Then CUFX = -CUFX
                    YCEDGE = 0.0#
                    XCEDGE = (Th(0) + EntPupil) * XCSTEPX / CUFX + ChMemxobj
                    ' An X height below 1e-6 is snapped to 0 so that ray falls on the chief ray.
                    If Math.Abs(XCEDGE) < 1.0E-06 Then
                        YCEDGE = 0.0#
                        XCEDGE = 0.0#
                    End If
                    ImageDirectionCheck = 0
                    Call TSKEW(i, YHTS, ChMemyobj, ChMemxobj, ChMemzobj, YCEDGE, XCEDGE, J1, k)
                    FanXimgDirChk(iFanField, i, jX) = ImageDirectionCheck
                    FanXErCode(iFanField, i, jX) = IERRAY(1)
                    FanXErSurf(iFanField, i, jX) = IERRAY(2)
                    XFanYref(jX) = YCEDGE
                    XFanXref(jX) = XCEDGE
                    XFanDY(iFanField, i, jX) = Ray(Msurf, 1) - ChiefMemory(1)
                    XFanDYA(iFanField, i, jX) = Ray(Msurf, 4) - ChiefMemory(4)
                    XFanDX(iFanField, i, jX) = Ray(Msurf, 2) - ChiefMemory(2)
                    XFanDXA(iFanField, i, jX) = Ray(Msurf, 5) - ChiefMemory(5)

                    XCOBJ = ChiefMemory(2)
                    xIMG = Ray(Msurf, 2)
                    XCTANC = System.Math.Tan(ChiefMemory(5) * Pi() / 180)
                    XCTANR = System.Math.Tan(Ray(Msurf, 5) * Pi() / 180)
                    XFanLAX(iFanField, i, jX) = 0.0#
                    If XCTANR <> XCTANC Then XFanLAX(iFanField, i, jX) = -(xIMG - XCOBJ) / (XCTANR - XCTANC)

                Next jX
            End If
        Next i
        ' This restores the interface mode saved before the chief trace; the ChiefTrace error exit
        ' skips this step.
        RayInterFace = tempRayInterFace
        Exit Sub
    End Sub
#End Region

End Module
