' Measures the ray-fan spread at surface Msurf for one object height on the Y axis and reduces it
' to two figures. A chief ray is traced first, and its row of Ray at Msurf is kept in ChiefMemory.
' Then, for each selected wavelength, a line of rays spaced evenly across the pupil in Y or in X
' is traced through TSKEW_forOptim. Each ray's offset from the kept chief row goes into the Fan
' arrays, indexed by iFanField, wavelength and ray number. Pupil positions come from SAY0 scaling,
' or from the direction-cosine limits that AplanaticRef returns when aplanatic aiming is on and
' ObjNA exceeds 0.1. The selected offsets end as an RMS in TTD and a largest magnitude in FanMax.
Option Strict Off
Option Explicit On

Partial Module NMinterface
    ''' <summary>
    ''' FANtype 0 and 2 build a Y fan and 1 and 3 an X fan. RayLo, RayUp and RayNbr give the
    ''' relative pupil range and the ray count for that one axis. An iW of 0 traces wavelengths 1 to
    ''' Nwave; any other value traces only wavelength iW. iErrFlag becomes 1 when any trace fails.
    ''' </summary>
    Private Sub OptimFanAplanatic(ByRef TypeW As String, ByRef FANtype As Short, ByRef NumOrGraph As Object, ByRef iFanField As Object, ByRef iErrFlag As Short, _
                                  ByRef RayObjY As Double, ByRef RayLo As Double, ByRef RayUp As Double, ByRef RayNbr As Double, ByRef iW As Short, _
                                  ByRef TTD As Double, ByRef FanMax As Double)
        Dim RayYLoIn As Double, RayYHiIn As Double, RayXLoIn As Double, RayXHiIn As Double
        Dim RayYLo As Double, RayYHi As Double, RayYNbr As Double, RayXLo As Double, RayXHi As Double, RayXNbr As Double
        Dim Yg As Double, Xg As Double, Zg As Double
        Dim YOBJ As Double, XOBJ As Double, Lobj As Double
        Dim COP As Double, Pass1 As Short, YCosine0 As Double, XCosine0 As Double, iWave As Short, IM0 As Short
        Dim I As Short, J As Short, K As Short, ILOOP1 As Short, ll As Short, LSO As Short
        Dim DRYM As Double, DRCY As Double, DRL As Double, DRE As Double
        Dim TEM As Double, TEMA As Double, XTEM As Double, Check As Double
        Dim XHE As Double, YHE As Double, ZHE As Double, XH As Double, YH As Double, ZH As Double

        ' RayInterFace is forced to 1 for the chief trace and to 0 for the fan rays, so its value
        ' is saved here and put back after the wavelength loop.
        tempRayInterFace = RayInterFace

        ' The object point has zero X and Z, so XOBJ and Lobj are 0 after scaling by SCY0 and only
        ' YOBJ carries the field height.
        Yg = RayObjY
        Xg = 0
        Zg = 0
        RayObjYtemp = Yg
        RayObjXtemp = Xg
        YOBJ = Yg * SCY0
        XOBJ = Xg * SCY0
        Lobj = Zg * SCY0
        DefocusZ = 0

        ' Only the axis FANtype selects receives a range. The other axis's Lo, Hi and Nbr stay at
        ' 0.
        If FANtype = 0 Or FANtype = 2 Then
            RayYLo = RayLo
            RayYHi = RayUp
            RayYNbr = RayNbr
        Else
            RayXLo = RayLo
            RayXHi = RayUp
            RayXNbr = RayNbr
        End If
        ''''''''''''''''''''''''''''''''''''
        If AplanaticAiming = 0 Or ObjNA <= 0.1 Then '  For paraxial, geometrical ray interface

            ' In the paraxial case, relative limits are scaled by SAY0 before any trace. For
            ' example, RayYHi 1 with SAY0 at 10 gives 10.
            RayYLoIn = RayYLo * SAY0
            RayYHiIn = RayYHi * SAY0
            RayXLoIn = RayXLo * SAY0
            RayXHiIn = RayXHi * SAY0

        End If


        '  This creates the same routine as the YFANL (Y FAN and Longintudinal ray set)
        tempRayInterFace = RayInterFace
        ' The chief trace runs with RayInterFace 1, ICENT 1, COP 0 and Pass1 1.
        RayInterFace = 1
        Nstop = ASTOP
        ICENT = 1    '  Flag for Using only the Chief ray (minimum assistance of edge rays)
        '
        '
        COP = 0.0#
        Pass1 = 1 ' Initialize for pass 1 and chief ray trace
        YCosine0 = 0.0#
        XCosine0 = 0.0#
        iWave = 1
        '  Trace chief ray to locate and orient the tangent surface:
        ChiefTrace_forOptimRay(RayObjY, iErrFlag, YOBJ, XOBJ, Lobj, iWave, YCosine0, XCosine0, Pass1)
        ' On a chief-ray failure, the cursor is reset, iErrFlag is set and no fan is traced.
        ' RayInterFace is left at 11, and TTD and FanMax keep their incoming values.
        If ChiefRayError <> 0 Then
            RayInterFace = 11
            System.Windows.Forms.Cursor.Current = Cursors.Default
            iErrFlag = 1
            Exit Sub
        Else

            ' Entries 0 to 12 of Ray's row at Msurf are copied because each fan trace overwrites
            ' Ray. Every fan offset below is measured against this copy.
            For K = 0 To 12
                ChiefMemory(K) = Ray(Msurf, K)
            Next
            If AplanaticAiming = 1 And ObjNA > 0.1 Then
                ' AplanaticRef runs after the chief trace and supplies the cosine limits, the
                ' centres and Ycos0X used for the fan.
                AplanaticRef(YOBJ, XOBJ, Lobj, YcosUp, YcosLo, XcosUp, XcosLo, YcosCen, XcosCen, Ycos0X)
                '  Chief ray is now an aplanatic ray for the arrays Y(array),Z(array),XCOS(array),YCOS(array)
                RayYLoIn = YcosCen + RayYLo * (YcosCen - YcosLo)
                ' Relative coordinates map linearly onto cosines: -1 gives YcosLo, 0 gives YcosCen
                ' and +1 gives YcosUp. For example, with YcosCen 0 and YcosUp 0.12, a RayYHi of 1
                ' gives 0.12.
                RayYHiIn = YcosCen + RayYHi * (YcosUp - YcosCen)
                RayXLoIn = XcosCen + RayXLo * (XcosCen - XcosLo)
                RayXHiIn = XcosCen + RayXhi * (XcosUp - XcosCen)
            End If
            ''''''''''''''''''''''''''''''''''''
            RayInterFace = 0 'Reset 
            ' Fan rays are traced with RayInterFace 0, COP 1, IM0 1 and Pass1 0, unlike the chief
            ' pass.
            Nstop = ASTOP
            COP = 1
            IM0 = 1
            Pass1 = 0
            If iW = 0 Then
                ll = 1  'First Wavelength
                LSO = Nwave 'Last Wavelength
            Else : ll = iW
                LSO = iW
            End If


            ' Both totals accumulate over every ray of every wavelength traced in this call.
            TTD = 0.0#
            FanMax = 0.0#
            For ILOOP1 = ll To LSO '  Wavelength Loop
                ''''''''''''''''''''''  Create the Y Fans Using straight-line slopes:
                If AplanaticAiming = 0 Or ObjNA <= 0.1 Then  ' Begin geometrical ray
                    If FANtype = 0 Or FANtype = 2 Then 'FANtype = 0 or 2 for the Y Fans.
                        ' The range is split into RayNbr - 1 intervals, so the first ray lands on
                        ' Hi and the last on Lo, and RayNbr must be at least 2. For example, Hi 1,
                        ' Lo -1 and five rays give a step of 0.5 and rays at 1, 0.5, 0, -0.5 and
                        ' -1.
                        DRYM = (RayYHiIn - RayYLoIn) / (RayYNbr - 1)
                        DRCY = (RayYHi - RayYLo) / (RayYNbr - 1)
                        For I = 1 To RayYNbr
                            YFanYreL(I) = RayYHi - (I - 1) * DRCY
                            TEM = RayYHiIn - (I - 1) * DRYM
                            TEMA = TEM
                            ' Any value within 0.00001 of zero, negative included, is traced as
                            ' +0.00001. YFanYref still records the unclamped TEM.
                            If Math.Abs(TEMA) < 0.00001 Then TEMA = 0.00001
                            XTEM = 0.0#
                            ' ImageDirectionCheck is cleared before each trace and read back
                            ' afterwards. CaObOffFlag is raised only while the trace runs.
                            ImageDirectionCheck = 0
                            CaObOffFlag = 1
                            TSKEW_forOptim(ILOOP1, COP, YOBJ, XOBJ, Lobj, TEMA, XTEM, IM0, Pass1)
                            CaObOffFlag = 0
                            ' A failure on any ray ends the routine with iErrFlag 1. Entries
                            ' already written for this fan and the partial TTD remain as they are.
                            If IERRAY(1) <> 0 Then
                                iErrFlag = 1
                                Exit Sub
                            End If
                            FanYimgDirChk(iFanField, ILOOP1, I) = ImageDirectionCheck
                            FanYErCode(iFanField, ILOOP1, I) = IERRAY(1)
                            FanYErSurf(iFanField, ILOOP1, I) = IERRAY(2)
                            YFanYref(I) = TEM
                            YFanXref(I) = 0.0#
                            ' Columns 1 and 4 are both stored whatever FANtype is, but only one
                            ' enters the totals: YFanDY for FANtype 0 and YFanDYA for FANtype 2.
                            YFanDY(iFanField, ILOOP1, I) = Ray(Msurf, 1) - ChiefMemory(1)
                            YFanDYA(iFanField, ILOOP1, I) = Ray(Msurf, 4) - ChiefMemory(4)
                            If FANtype = 0 Then 'geometrical Y Fan
                                'Always use the real value.

                                Check = Math.Abs(YFanDY(iFanField, ILOOP1, I))
                                ' TTD sums squared offsets for the RMS, while FanMax keeps the
                                ' largest single magnitude.
                                TTD = TTD + Check ^ 2
                                If Check > FanMax Then FanMax = Check
                            ElseIf FANtype = 2 Then 'aplanatic Y Fan


                                Check = Math.Abs(YFanDYA(iFanField, ILOOP1, I))
                                TTD = TTD + Check ^ 2
                                If Check > FanMax Then FanMax = Check
                            End If
                        Next
                    End If
                    '
                    '  Create the X Fans Using straight-line slopes:
                    If FANtype = 1 Or FANtype = 3 Then
                        ' FANtype = 1 or 3 for the X Fans.
                        DRL = (RayXHiIn - RayXLoIn) / (RayXNbr - 1)
                        DRE = (RayXHi - RayXLo) / (RayXNbr - 1)
                        For J = 1 To RayXNbr '  Create the X ray fans

                            TEM = 0.0#
                            ' In the paraxial X fan, TEM stays 0 and XTEM goes to the trace
                            ' without the near-zero clamp used for Y.
                            XFanXreL(J) = RayXHi - (J - 1) * DRE
                            XTEM = RayXHiIn - (J - 1) * DRL
                            ImageDirectionCheck = 0
                            CaObOffFlag = 1
                            TSKEW_forOptim(ILOOP1, COP, YOBJ, XOBJ, Lobj, TEM, XTEM, IM0, Pass1)
                            CaObOffFlag = 0
                            If IERRAY(1) <> 0 Then
                                iErrFlag = 1
                                Exit Sub ' return to NMDriver
                            End If

                            FanXimgDirChk(iFanField, ILOOP1, J) = ImageDirectionCheck
                            FanXErCode(iFanField, ILOOP1, J) = IERRAY(1)
                            FanXErSurf(iFanField, ILOOP1, J) = IERRAY(2)
                            XFanYref(J) = 0.0#
                            XFanXref(J) = XTEM
                            ' Columns 2 and 5 play the same role for X: XFanDX enters the totals
                            ' for FANtype 1 and XFanDXA for FANtype 3.
                            XFanDX(iFanField, ILOOP1, J) = Ray(Msurf, 2) - ChiefMemory(2)
                            XFanDXA(iFanField, ILOOP1, J) = Ray(Msurf, 5) - ChiefMemory(5)

                            If FANtype = 1 Then 'geometrical X Fan

                                Check = Math.Abs(XFanDX(iFanField, ILOOP1, J))
                                TTD = TTD + Check ^ 2
                                If Check > FanMax Then FanMax = Check
                            ElseIf FANtype = 3 Then 'aplanatic X Fan

                                Check = Math.Abs(XFanDXA(iFanField, ILOOP1, J))
                                TTD = TTD + Check ^ 2
                                If Check > FanMax Then FanMax = Check
                            End If
                        Next
                    End If ' end If FANtype = 1 or 3

                End If  ' end geometrical ray
                If AplanaticAiming = 1 And ObjNA > 0.1 Then ' Begin aplanatic ray

                    If FANtype = 0 Or FANtype = 2 Then 'FANtype = 0 or 2 for the Y Fans.
                        DRYM = (RayYHiIn - RayYLoIn) / (RayYNbr - 1)
                        DRCY = (RayYHi - RayYLo) / (RayYNbr - 1)
                        For I = 1 To RayYNbr
                            YFanYreL(I) = RayYHi - (I - 1) * DRCY
                            YHE = RayYHiIn - (I - 1) * DRYM
                            XHE = 0.0#

                            ' YHE is treated as a Y direction cosine with zero X cosine, and ZHE
                            ' completes the unit vector. Its sign follows Th(0) + EntPupil, so TEM
                            ' lands on the correct side.
                            ZHE = Math.Sqrt(1 - (XHE ^ 2 + YHE ^ 2))
                            If Th(0) + EntPupil < 0 Then ZHE = -ZHE
                            ' TEM is where a straight line from the object point with these
                            ' cosines meets a plane Th(0) + EntPupil away. For example, at
                            ' distance 100 with YHE 0.6, ZHE is 0.8 and TEM is 75 + YOBJ.
                            TEM = (Th(0) + EntPupil) * YHE / ZHE + YOBJ

                            'should not be necessary
                            If Math.Abs(YFanYreL(I)) < 0.000001 Then
                                ' When the relative coordinate is effectively zero, the centre ray
                                ' is traced at exactly TEM 0.
                                TEM = 0.0#
                                YFanYreL(I) = 0.0#
                            End If
                            XTEM = 0.0#
                            ImageDirectionCheck = 0
                            CaObOffFlag = 1
                            TSKEW_forOptim(ILOOP1, COP, YOBJ, XOBJ, Lobj, TEM, XTEM, IM0, Pass1)
                            CaObOffFlag = 0
                            If IERRAY(1) <> 0 Then
                                iErrFlag = 1
                                Exit Sub ' return to NMDriver
                            End If

                            FanYimgDirChk(iFanField, ILOOP1, I) = ImageDirectionCheck
                            FanYErCode(iFanField, ILOOP1, I) = IERRAY(1)
                            FanYErSurf(iFanField, ILOOP1, I) = IERRAY(2)
                            YFanYref(I) = TEM
                            YFanXref(I) = 0.0#
                            YFanDY(iFanField, ILOOP1, I) = Ray(Msurf, 1) - ChiefMemory(1)
                            YFanDYA(iFanField, ILOOP1, I) = Ray(Msurf, 4) - ChiefMemory(4)
                            If FANtype = 0 Then 'geometrical Y Fan
                                'Always use the real value.

                                Check = Math.Abs(YFanDY(iFanField, ILOOP1, I))
                                TTD = TTD + Check ^ 2
                                If Check > FanMax Then FanMax = Check
                            ElseIf FANtype = 2 Then 'aplanatic Y Fan


                                Check = Math.Abs(YFanDYA(iFanField, ILOOP1, I))
                                TTD = TTD + Check ^ 2
                                If Check > FanMax Then FanMax = Check
                            End If
                        Next
                    End If
                    '
                    '  Create the X Fans:
                    If FANtype = 1 Or FANtype = 3 Then
                        ' FANtype = 1 or 3 for the X Fans.
                        DRL = (RayXHiIn - RayXLoIn) / (RayXNbr - 1)
                        DRE = (RayXHi - RayXLo) / (RayXNbr - 1)
                        For J = 1 To RayXNbr '  Create the X ray fans

                            XFanXreL(J) = RayXHi - (J - 1) * DRE
                            ' For the X fan, Ycos0X from AplanaticRef is held as ZH, and YH steps
                            ' across the X cosine range. XH completes the unit vector and takes
                            ' its sign from Th(0) + EntPupil.
                            ZH = Ycos0X
                            YH = RayXHiIn - (J - 1) * DRL

                            XH = Math.Sqrt(1 - (ZH ^ 2 + YH ^ 2))
                            If Th(0) + EntPupil < 0 Then XH = -XH
                            TEM = 0.0#
                            ' This follows the same straight-line projection as the Y fan. XOBJ is
                            ' always 0 here.
                            XTEM = (Th(0) + EntPupil) * YH / XH + XOBJ

                            'should not be necessary
                            If Math.Abs(XTEM) < 0.000001 Then
                                ' Near-zero XTEM is snapped to exactly 0, so the central X ray is
                                ' traced at the axis.
                                TEM = 0.0#: XTEM = 0.0#
                            End If
                            ImageDirectionCheck = 0
                            CaObOffFlag = 1
                            TSKEW_forOptim(ILOOP1, COP, YOBJ, XOBJ, Lobj, TEM, XTEM, IM0, Pass1)

                            CaObOffFlag = 0
                            If IERRAY(1) <> 0 Then
                                iErrFlag = 1
                                Exit Sub ' return to NMDriver
                            End If

                            FanXimgDirChk(iFanField, ILOOP1, J) = ImageDirectionCheck
                            FanXErCode(iFanField, ILOOP1, J) = IERRAY(1)
                            FanXErSurf(iFanField, ILOOP1, J) = IERRAY(2)
                            ' XFanYref receives TEM, which is 0 for every ray of this fan.
                            XFanYref(J) = TEM
                            XFanXref(J) = XTEM
                            XFanDX(iFanField, ILOOP1, J) = Ray(Msurf, 2) - ChiefMemory(2)
                            XFanDXA(iFanField, ILOOP1, J) = Ray(Msurf, 5) - ChiefMemory(5)

                            If FANtype = 1 Then 'geometrical X Fan

                                Check = Math.Abs(XFanDX(iFanField, ILOOP1, J))
                                TTD = TTD + Check ^ 2
                                If Check > FanMax Then FanMax = Check
                            ElseIf FANtype = 3 Then 'aplanatic X Fan

                                Check = Math.Abs(XFanDXA(iFanField, ILOOP1, J))
                                TTD = TTD + Check ^ 2
                                If Check > FanMax Then FanMax = Check
                            End If
                        Next
                    End If ' end If FANtype = 1 or 3

                End If  ' end aplanatic ray

            Next ' end wavelength loop

            If FANtype = 0 Or FANtype = 2 Then
                ' The RMS divides by rays per fan times wavelengths traced. For example, 5 rays
                ' over 3 wavelengths give 15 samples, and a sum of 0.0015 yields TTD =
                ' sqrt(0.0001) = 0.01.
                TTD = Math.Sqrt(TTD / (RayYNbr * (LSO - ll + 1)))
            Else '   If FANtype = 1 or 3 then


                TTD = Math.Sqrt(TTD / (RayXNbr * (LSO - ll + 1)))
            End If
            ' The saved RayInterFace is restored only on this normal path; the early exits above
            ' return without it.
            RayInterFace = tempRayInterFace

        End If '    Abort Sub due to chief ray error
    End Sub
End Module
