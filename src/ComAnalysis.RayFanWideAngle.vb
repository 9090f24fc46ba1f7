' Traces a meridional and a sagittal fan of rays for one field point at every wavelength, and
' stores each ray's deviation from a saved chief ray in arrays indexed by field, wavelength and
' ray number. Fan limits and counts come either from the numeric form's text boxes or from fixed
' graph defaults. A chief-ray trace must succeed first, and its data at Msurf is copied into
' ChiefMemory before any fan ray is traced. RayInterFace is saved, set to 1 for the chief trace
' and 0 for the fan traces, and restored only on the normal exit.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ComAnalysis

    ''' <summary>
    ''' NumOrGraph 0 reads fan settings from RayEval2 and 1 uses fixed graph settings, while
    ''' iFanField selects the field row in every stored fan array.
    ''' </summary>
    Public Sub RayFanWideAngle(ByRef Object_Renamed As System.Windows.Forms.Form, ByRef NumOrGraph As Object, ByRef iFanField As Object)

        Dim temp1 As Double
        Dim temp2 As Double
        Dim tempYrel, tempXrel As Double
        Dim NxtmpSt As Short
        Dim DJ1 As Double
        Dim DJ1A, DJ2A As Double
        Dim YimgY, XimgY As Double

        tempRayInterFace = RayInterFace

        RayObjYV = FanObjYV(iFanField)
        RayObjXV = 0.0#
        RayObjZV = 0.0#
        RayObjYtemp = RayObjYV
        RayObjXtemp = RayObjXV
        ' When Th(0) is at least 1e8 in magnitude and ray aiming is 1, the object height is taken
        ' from TempObjHtRates instead of FanObjYV.
        If RayAiming = 1 And System.Math.Abs(Th(0)) >= 100000000.0# Then
            RayObjYtemp = TempObjHtRates(iFanField)
            RayObjXtemp = 0.0#
        End If

        Dim YtmpLow, YtmpHi, Ytmp As Double
        Dim XtmpLow, XtmpHi, Xtmp As Double
        Dim YZero As Double

        ' Trace coordinates are the object coordinates scaled by SCY0, and the same
        ' infinite-object override is applied again to these scaled values.
        YZero = RayObjYV * SCY0
        Dim XZero As Double
        XZero = RayObjXV * SCY0
        Dim ZZero As Double
        ZZero = RayObjZV * SCY0

        If RayAiming = 1 And System.Math.Abs(Th(0)) >= 100000000.0# Then
            YZero = TempObjHtRates(iFanField) * SCY0
            XZero = 0.0 * SCY0
            ZZero = 0.0 * SCY0
        End If

        If NumOrGraph = 0 Then
            DefocusZ = Val(RayEval2.Parm1Box.Text)

            RayYloV = Val(RayEval2.RayYloBox.Text)
            RayYupV = Val(RayEval2.RayYupBox.Text)
            RayYNbrV = Val(RayEval2.RayYNbrBox.Text)
            ' A negative count stops before any tracing and returns focus to the offending box,
            ' while zero falls back to 11 Y rays (6 X rays below).
            If RayYNbrV < 0 Then
                If Language = "ENG" Then
                    MsgBox("Invalid Nbr of rays.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("光線本数が不適切です", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                RayEval2.RayYNbrBox.Focus()
                Exit Sub
            ElseIf RayYNbrV = 0 Then
                RayYNbrV = 11
            End If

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
            ElseIf RayXNbrV = 0 Then
                RayXNbrV = 6
            End If

        ElseIf NumOrGraph = 1 Then
            DefocusZ = Val(RayEval2G.Parm1Box.Text)
            ' Graph mode fixes the Y fan at -1 to 1 with 21 rays and the X fan at 0 to 1 with 11
            ' rays, so X steps by 0.1 from 1.0 down to 0.
            RayYloV = -1.0#
            RayYupV = 1.0#
            RayYNbrV = 21
            RayXloV = 0.0#
            RayXupV = 1.0#
            RayXNbrV = 11
        End If

        tempRayInterFace = RayInterFace
        RayInterFace = 1
        Nstop = ASTOP
        ICENT = 1
        Dim L As Double
        Dim Ms As Short
        Dim Ixs, Iys As Double

        L = 0.0#
        Ms = 1
        Ixs = 0.0#
        Iys = 0.0#

        Dim I As Short
        Dim WaveNbrVtmp As Short
        Dim M As Short
        Dim J As Short

        '     Make sure to trace the base wavelength
        Call ChiefTrace(YZero, XZero, ZZero, 1, Ixs, Iys, Ms)
        ' On chief-ray failure RayInterFace is left at 11, not the saved value, and no fan data is
        ' written.
        If ChiefRayError Then
            RayInterFace = 11
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        ' Later fan traces overwrite yIMG, xIMG and the other image results, so the chief-ray
        ' values are kept in the *1 copies.
        yIMG1 = yIMG
        xIMG1 = xIMG
        TFS1 = TFS
        SFS1 = SFS
        DIST1 = DIST
        SphereImY1 = SphereImY
        SphereImR1 = SphereImR
        OPLchief1 = OPLchief
        PlaneYeCt1 = PlaneYeCt

        ' ChiefMemory is filled only here, so every wavelength's fan deviations are measured
        ' against this single chief ray.
        For I = 0 To 12
            ChiefMemory(I) = Ray(Msurf, I)
        Next I

        RayInterFace = 0 ' Do no output image plane waves/fans
        Nstop = ASTOP
        'NOTE: WaveNbrV is passed by reference. On return, it will
        'be zero. However, we do not want to trace waves
        'at different wavelengths, only at the base wavelength.
        'WaveNbrVtmp will contain the current value of the WaveNbrV
        WaveNbrVtmp = WaveNbrV
        L = 1.0#
        M = 1
        Ms = 0

        For I = 1 To Nwave
            If RayAiming = 1 Then
                Ixs = 0.0#
                Iys = 0.0#
                Call ChiefTraceWV(YZero, XZero, ZZero, I, Ixs, Iys, Ms)
            End If

            ' A single-ray fan gets a zero step, which avoids dividing by zero and places that one
            ' ray at RayYupV.
            If RayYNbrV > 1 Then
                temp1 = (YtmpHi - YtmpLow) / (RayYNbrV - 1)
                tempYrel = (RayYupV - RayYloV) / (RayYNbrV - 1)
            Else
                temp1 = 0 : tempYrel = 0
            End If

            '	  First trace fan of rays in Yimage direction

            For J = 1 To RayYNbrV
                ' The relative pupil coordinate starts at RayYupV and steps down by tempYrel. For a -1
                ' to 1 range with 21 rays, ray 11 lands on 0.
                YFanYreL(J) = RayYupV - (J - 1) * tempYrel
                Ytmp = YtmpHi - (J - 1) * temp1
                Xtmp = 0
                NxtmpSt = 0
                ' The relative pupil coordinate times Clap(ASTOP) gives the target point on the
                ' stop.
                YimgY = YFanYreL(J) * Clap(ASTOP)
                XimgY = 0 * Clap(ASTOP)
                ' Aiming modes 0 and 1 find the launch point with RayStop, measured from the chief
                ' ray's entrance point, and any other mode uses RayStopEP.
                If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
                    Call RayStop(I, YZero, XZero, ZZero, YimgY, XimgY, NxtmpSt, Ms)
                    Ytmp = PlaneYe - PlaneYeCt
                    Xtmp = PlaneXe - PlaneXeCt
                Else
                    Call RayStopEP(YimgY, XimgY, Ytmp, Xtmp, NxtmpSt)
                End If
                ' A Y launch value within 1e-5 of zero, including a small negative one such as
                ' -0.000003, is replaced by +1e-5.
                If Math.Abs(Ytmp) < 0.00001 Then Ytmp = 1.0E-05
                L = 1.0#
                M = 1
                Ms = 0
                RayInterFace = 0
                ' The skew trace runs only when the aiming status is 0, and afterwards Ytmp holds
                ' the stop target, so YFanYref records that target.
                If NxtmpSt = 0 Then
                    ImageDirectionCheck = 0
                    Call TSKEW(I, L, YZero, XZero, ZZero, Ytmp, Xtmp, M, Ms)
                    Ytmp = YimgY
                    Xtmp = XimgY
                End If

                ' IERRAY(1) and IERRAY(2) are the error code and the error surface of the trace.
                FanYimgDirChk(iFanField, I, J) = ImageDirectionCheck
                FanYErCode(iFanField, I, J) = IERRAY(1)
                FanYErSurf(iFanField, I, J) = IERRAY(2)

                YFanYref(J) = Ytmp
                YFanXref(J) = 0
                ' Column 1 of Ray is the height and column 4 the angle in degrees, as the Pi/180
                ' conversion below shows.
                YFanDY(iFanField, I, J) = Ray(Msurf, 1) - ChiefMemory(1)
                YFanDYA(iFanField, I, J) = Ray(Msurf, 4) - ChiefMemory(4)
                YFanDX(iFanField, I, J) = 0
                YFanDXA(iFanField, I, J) = 0

                DJ1 = ChiefMemory(1)
                yIMG = Ray(Msurf, 1)
                DJ1A = Math.Tan(ChiefMemory(4) * Pi() / 180.0#)
                DJ2A = Math.Tan(Ray(Msurf, 4) * Pi() / 180.0#)
                YFanLAY(iFanField, I, J) = 0
                ' Height difference divided by slope difference gives the axial distance from
                ' Msurf to where the ray crosses the chief ray. For example, a height difference
                ' of 0.02 and a slope difference of 0.01 give -2, and equal slopes leave 0.
                If DJ2A <> DJ1A Then YFanLAY(iFanField, I, J) = -(yIMG - DJ1) / (DJ2A - DJ1A)

            Next J

            '       Next the fan of rays in the Ximage direction
            If RayXNbrV > 1 Then
                temp2 = (XtmpHi - XtmpLow) / (RayXNbrV - 1)
                tempXrel = (RayXupV - RayXloV) / (RayXNbrV - 1)
            Else
                temp2 = 0 : tempXrel = 0
            End If

            For J = 1 To RayXNbrV
                Ytmp = 0
                XFanXreL(J) = RayXupV - (J - 1) * tempXrel
                Xtmp = XtmpHi - (J - 1) * temp2

                Dim YtmpSt As Short = 0
                YimgY = 0 * Clap(ASTOP)
                XimgY = XFanXreL(J) * Clap(ASTOP)
                If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
                    Call RayStop(I, YZero, XZero, ZZero, YimgY, XimgY, YtmpSt, Ms)
                    Ytmp = PlaneYe - PlaneYeCt
                    Xtmp = PlaneXe - PlaneXeCt
                Else
                    Call RayStopEP(YimgY, XimgY, Ytmp, Xtmp, YtmpSt)
                End If
                If Math.Abs(Ytmp) < 0.00001 Then Ytmp = 1.0E-05
                L = 1.0#
                M = 1
                Ms = 0
                RayInterFace = 0
                If YtmpSt = 0 Then
                    ImageDirectionCheck = 0
                    Call TSKEW(I, L, YZero, XZero, ZZero, Ytmp, Xtmp, M, Ms)
                    Ytmp = YimgY
                    Xtmp = XimgY
                End If

                FanXimgDirChk(iFanField, I, J) = ImageDirectionCheck
                FanXErCode(iFanField, I, J) = IERRAY(1)
                FanXErSurf(iFanField, I, J) = IERRAY(2)

                ' Unlike the Y fan, the X fan references record the ray's actual coordinates at
                ' the stop surface.
                XFanYref(J) = Ray(ASTOP, 1)
                XFanXref(J) = Ray(ASTOP, 2)

                XFanDY(iFanField, I, J) = Ray(Msurf, 1) - ChiefMemory(1)
                XFanDYA(iFanField, I, J) = Ray(Msurf, 4) - ChiefMemory(4)
                ' Columns 2 and 5 give the X height and the X angle, which the X fan needs in
                ' addition to the Y deviations.
                XFanDX(iFanField, I, J) = Ray(Msurf, 2) - ChiefMemory(2)
                XFanDXA(iFanField, I, J) = Ray(Msurf, 5) - ChiefMemory(5)

                DJ1 = ChiefMemory(2)
                xIMG = Ray(Msurf, 2)
                DJ1A = Math.Tan(ChiefMemory(5) * Pi() / 180.0#)
                DJ2A = Math.Tan(Ray(Msurf, 5) * Pi() / 180.0#)
                XFanLAX(iFanField, I, J) = 0
                ' Same crossing-distance formula as the Y fan, using the X height and the X angle.
                If DJ2A <> DJ1A Then XFanLAX(iFanField, I, J) = -(xIMG - DJ1) / (DJ2A - DJ1A)

            Next J
        Next I
        ' Restores the interface mode saved at entry.
        RayInterFace = tempRayInterFace

    End Sub
End Module
