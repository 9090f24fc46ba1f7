' Traces a Y or X ray fan for one field point and reports its spread for the optimizer: ttd
' returns the RMS and FanMax the largest absolute deviation from the chief ray. When ray aiming is
' on and Th(0) is at least 1e8 in size, the field value is first converted from a fraction of the
' field angle. It is then scaled by SCY0, and one chief ray is traced and its Msurf row saved in
' ChiefMemory. For each selected wavelength, fan rays are aimed at the stop with RayStop or
' RayStopEP and traced with TSKEW_forOptim, and their differences from ChiefMemory and their error
' codes go into the per-field, per-wavelength fan arrays.
Option Strict Off
Option Explicit On
Partial Module NMinterface
    Private Sub OptimFanWideAngle(ByRef TypeW As String, ByRef FANtype As Short, ByRef NumOrGraph As Object, ByRef iFanField As Object _
                               , ByRef iErrFlag As Short, ByRef RayObjY As Double, ByRef RayLo As Double _
                               , ByRef RayUp As Double, ByRef RayNbr As Double, ByRef iW As Short, ByRef ttd As Double, ByRef FanMax As Double)
        Dim Dtemp As Double, DtempX As Double
        Dim j As Short, Lfan As Short, mfan As Short
        Dim K As Short, LQW As Short
        Dim dPYdPT As Double, dPXdPT As Double, dPYeLap As Double, dRYObsv As Double, dRXObsv As Double
        Dim dPy As Double, dUy As Double, dPx As Double, dUx As Double
        Dim doUy As Double, doPy As Double, doUx As Double, doPx As Double
        Dim mstop As Short, stp As Short
        Dim Wd1 As Double, Wd2 As Double
        Dim iw1 As Short, iw2 As Short, iwk As Short
        Dim iWj As Short
        Dim Wj As Double
        Dim dtemp2, dtemp3, dtemp4, dtemp5 As Double
        Dim dRmyL, dRmyU, dRmxL, dRmxU, RmyT, RmxT As Double
        Dim dRayObj As Double, djXpc As Double, djYpc As Double
        Dim dRayObjX As Double, dRayObjY As Double, dRayObjZ As Double, djFano, djForm As Double
        Dim djUpcam As Double, djCon As Double
        Dim dRayObjXtemp, dRayObjYtemp, dRayObjZtemp As Double
        Dim iFanArray As Short

        tempRayInterFace = RayInterFace
        dRayObjY = RayObjY
        dRayObjX = 0
        dRayObjZ = 0
        ' With ray aiming on and Th(0) at least 1e8 in size, RayObjY is read as a fraction of FANG
        ' degrees and turned into a ratio of tangents; e.g. FANG 60 and RayObjY 0.5 give 30
        ' degrees, tan30/tan60 = 0.577/1.732 ≈ 0.333, so dRayObjY becomes about 1/3 rather than
        ' 0.5.
        If RayAiming = 1 And Math.Abs(Th(0)) >= 100000000.0 Then
            dtemp = FANG * RayObjY 'condition:Finite and Object-top telecentric ==>0<=Theta<Pi/2
            ' The tangent diverges at 90 degrees, so the sub returns here before any tracing, with
            ' iErrFlag set and RayInterFace untouched.
            If Math.Abs(dtemp) >= 90 Then '90度以上の視野を指定された
                If Language = "ENG" Then
                    MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, AppName)
                End If
                iErrFlag = 1
                Exit Sub
            End If
            dtemp = Math.Tan(dtemp * 3.14159265358979 / 180) / Math.Tan(FANG * 3.14159265358979 / 180)
            dRayObjY = dtemp
            dRayObjX = 0
            dRayObjZ = 0
        End If

        ' The unscaled field coordinates go to module state before all three components are
        ' multiplied by SCY0 for tracing.
        RayObjYtemp = dRayObjY
        RayObjXtemp = dRayObjX
        dRayObjY = dRayObjY * SCY0
        dRayObjX = dRayObjX * SCY0

        dRayObjZ = dRayObjZ * SCY0
        DefocusZ = 0

        ' RayLo, RayUp and RayNbr are the lower and upper relative pupil limits and the sample
        ' count; they fill the Y set for FANtype 0 and 2 and the X set for 1 and 3, and any other
        ' FANtype leaves both unset so no fan is traced.
        If FANtype = 0 Or FANtype = 2 Then
            dRYObsv = RayLo : RmyT = RayUp : dPYeLap = RayNbr
        ElseIf FANtype = 1 Or FANtype = 3 Then
            dRXObsv = RayLo : RmxT = RayUp : dPXdPT = RayNbr
        End If
        ' RayInterFace is saved and set to 1 for the chief trace; it becomes 11 if that trace
        ' fails and 0 for the fan traces, and the saved value is put back only at the normal end
        ' of the sub.
        tempRayInterFace = RayInterFace
        RayInterFace = 1
        Nstop = ASTOP

        '#### CHIEF RAY TRACE ####
        ICENT = 1 : Wj = 0 : K = 1 : dRayObjXtemp = 0.0# : dRayObjYtemp = 0.0# : iWj = 1

        Call ChiefTrace_forOptimRay(RayObjY, iErrFlag, dRayObjY, dRayObjX, dRayObjZ, iWj, dRayObjXtemp, dRayObjYtemp, K)
        If ChiefRayError <> 0 Then
            RayInterFace = 11
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            iErrFlag = 1 : Exit Sub
        End If
        ' ChiefMemory keeps row Msurf of this first chief trace, so every wavelength's fan below
        ' is measured against this one chief ray, even when the chief ray is re-aimed per
        ' wavelength.
        For j = 0 To 12
            ChiefMemory(j) = CDbl(Ray(Msurf, j))
        Next
        RayInterFace = 0
        Nstop = ASTOP
        '       ###   BEGIN CALCULATION OF CHIEF RAY DATA
        Wj = 1 : j = 1 : K = 0
        ' An iW of 0 selects every wavelength from 1 to Nwave; any other value limits the loop to
        ' that single wavelength.
        If iW = 0 Then iw1 = 1 : iw2 = Nwave Else iw1 = iW : iw2 = iW

        ttd = 0
        FanMax = 0
        For iwk = iw1 To iw2
            '#### CHIEF RAY TRACE ####
            If RayAiming = 1 Then
                dRayObjXtemp = 0.0# : dRayObjYtemp = 0.0#
                Call ChiefWV_forOptimRay(dRayObjY, dRayObjX, dRayObjZ, iwk, dRayObjXtemp, dRayObjYtemp, K)
                If ChiefRayError <> 0 Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    iErrFlag = 1 : Exit Sub
                End If
            End If

            If FANtype = 0 Or FANtype = 2 Then 'Y軸の計算
                dtemp3 = (dRmyU - dRmyL) / (dPYeLap - 1)
                ' Sample positions step evenly from RmyT down to dRYObsv; e.g. RayUp 1, RayLo -1
                ' and RayNbr 5 give a step of 0.5 and YFanYreL values 1, 0.5, 0, -0.5, -1.
                doUy = (RmyT - dRYObsv) / (dPYeLap - 1)
                For mstop = 1 To dPYeLap
                    YFanYreL(mstop) = RmyT - (mstop - 1) * doUy  '相対瞳座標のY成分
                    dPy = dRmyU - (mstop - 1) * dtemp3
                    dPx = 0
                    mfan = 0
                    ' The relative coordinate is scaled by the stop's Clap value and passed as the
                    ' first pupil argument to RayStop or RayStopEP, with zero as the second.
                    doPx = YFanYreL(mstop) * Clap(ASTOP) : doPy = 0 * Clap(ASTOP)
                    ' RayAimingEasy 0 or 1 aims with RayStop and takes the pupil offsets relative
                    ' to the chief ray's PlaneYeCt and PlaneXeCt; other values use RayStopEP,
                    ' which writes dPy and dPx itself.
                    If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
                        Call RayStop(iwk, dRayObjY, dRayObjX, dRayObjZ, doPx, doPy, mfan, K)
                        dPy = PlaneYe - PlaneYeCt
                        dPx = PlaneXe - PlaneXeCt
                    Else
                        Call RayStopEP(doPx, doPy, dPy, dPx, mfan)
                    End If
                    ' This clamp drops the sign: 0 and -0.000003 both become +0.00001.
                    If Math.Abs(dPy) < 0.00001 Then dPy = 0.00001
                    Wj = 1 : j = 1 : K = 0
                    RayInterFace = 0
                    ' Only when mfan stays 0 is the ray traced; a nonzero mfan skips
                    ' TSKEW_forOptim and the rows below are filled from the Ray array as it
                    ' already stands. CaObOffFlag is 1 only around the call, and a trace error
                    ' ends the sub with iErrFlag set to 1.
                    If mfan = 0 Then
                        Wj = 0
                        ImageDirectionCheck = 0
                        CaObOffFlag = 1
                        Call TSKEW_forOptim(iwk, Wj, dRayObjY, dRayObjX, dRayObjZ, dPy, dPx, j, K)
                        CaObOffFlag = 0
                        If IERRAY(1) <> 0 Then iErrFlag = 1 : Exit Sub
                        Wj = 1 : dPy = doPx : dPx = doPy
                    End If
                    ' The image direction flag, error code and error surface are stored by field,
                    ' wavelength and sample; YFanDY and YFanDYA hold components 1 and 4 of
                    ' Ray(Msurf) minus the chief ray's.
                    FanYimgDirChk(iFanField, iwk, mstop) = ImageDirectionCheck
                    FanYErCode(iFanField, iwk, mstop) = IERRAY(1)
                    FanYErSurf(iFanField, iwk, mstop) = IERRAY(2)
                    YFanYref(mstop) = dPy
                    YFanXref(mstop) = 0
                    YFanDY(iFanField, iwk, mstop) = Ray(Msurf, 1) - ChiefMemory(1)
                    YFanDYA(iFanField, iwk, mstop) = Ray(Msurf, 4) - ChiefMemory(4)
                    ' FANtype 0 scores the component-1 difference and FANtype 2 the component-4
                    ' difference; ttd gathers their squares and FanMax the largest absolute value.
                    If FANtype = 0 Then
                        Dtemp = Math.Abs(YFanDY(iFanField, iwk, mstop))
                        ttd = ttd + Dtemp ^ 2
                        If Dtemp > FanMax Then FanMax = Dtemp
                    ElseIf FANtype = 2 Then
                        Dtemp = Math.Abs(YFanDYA(iFanField, iwk, mstop))
                        ttd = ttd + Dtemp ^ 2
                        If Dtemp > FanMax Then FanMax = Dtemp
                    End If
                Next mstop
            End If

            If FANtype = 1 Or FANtype = 3 Then
                dtemp4 = (dRmxU - dRmxL) / (dPXdPT - 1)
                dtemp5 = (RmxT - dRXObsv) / (dPXdPT - 1)
                ' The X fan mirrors the Y fan using RmxT, dRXObsv and dPXdPT, but it stores the
                ' ray's components 1 and 2 at ASTOP as reference coordinates and scores components
                ' 2 and 5 at Msurf.
                For stp = 1 To dPXdPT
                    dPy = 0
                    XFanXreL(stp) = RmxT - (stp - 1) * dtemp5
                    dPx = dRmxU - (stp - 1) * dtemp4
                    mfan = 0
                    doPy = 0 * Clap(ASTOP) : doPx = XFanXreL(stp) * Clap(ASTOP)
                    If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
                        ' Here doPy is passed ahead of doPx, so the zero goes first and the scaled
                        ' relative coordinate second.
                        Call RayStop(iwk, dRayObjY, dRayObjX, dRayObjZ, doPy, doPx, mfan, K)
                        dPy = PlaneYe - PlaneYeCt
                        dPx = PlaneXe - PlaneXeCt
                    Else
                        Call RayStopEP(doPy, doPx, dPy, dPx, mfan)
                    End If
                    If Math.Abs(dPy) < 0.00001 Then dPy = 0.00001
                    Wj = 1 : j = 1 : K = 0
                    RayInterFace = 0
                    If mfan = 0 Then
                        CaObOffFlag = 1
                        ImageDirectionCheck = 0
                        Call TSKEW_forOptim(iwk, Wj, dRayObjY, dRayObjX, dRayObjZ, dPy, dPx, j, K)
                        CaObOffFlag = 0
                        If IERRAY(1) <> 0 Then iErrFlag = 1 : Exit Sub
                        dPy = doPy : dPx = doPx
                    End If

                    FanXimgDirChk(iFanField, iwk, stp) = ImageDirectionCheck
                    FanXErCode(iFanField, iwk, stp) = IERRAY(1)
                    FanXErSurf(iFanField, iwk, stp) = IERRAY(2)
                    XFanYref(stp) = Ray(ASTOP, 1)
                    XFanXref(stp) = Ray(ASTOP, 2)
                    XFanDX(iFanField, iwk, stp) = Ray(Msurf, 2) - ChiefMemory(2)
                    XFanDXA(iFanField, iwk, stp) = Ray(Msurf, 5) - ChiefMemory(5)
                    If FANtype = 1 Then
                        Dtemp = Math.Abs(XFanDX(iFanField, iwk, stp))
                        ttd = ttd + Dtemp ^ 2
                        If Dtemp > FanMax Then FanMax = Dtemp
                    ElseIf FANtype = 3 Then
                        Dtemp = Math.Abs(XFanDXA(iFanField, iwk, stp))
                        ttd = ttd + Dtemp ^ 2
                        If Dtemp > FanMax Then FanMax = Dtemp
                    End If

                Next stp
            End If

        Next iwk

        ' ttd becomes the RMS over all samples and wavelengths; e.g. 5 samples over 3 wavelengths
        ' with squares summing to 0.0015 give sqrt(0.0015/15) = 0.01.
        If FANtype = 0 Or FANtype = 2 Then
            ttd = Math.Sqrt(ttd / (dPYeLap * (iw2 - iw1 + 1)))
        Else
            ttd = Math.Sqrt(ttd / (dPXdPT * (iw2 - iw1 + 1)))
        End If

        RayInterFace = tempRayInterFace
    End Sub
End Module
