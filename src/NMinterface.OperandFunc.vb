' Computes the current value of the optimization operand at index i and hands it back through
' ElementV. After one ComAnalysis.ParaClapOptim(1) call, the seven-character code in
' OptimizeCom.OpeType(i) picks the method: paraxial system values are read straight from
' ComAnalysis, chief-ray measures come from the OptimChief helpers, single rays are traced by
' OptimRayFunc or OptimRayFuncWide and read back from DEFINI.DataMemory, and fans go through
' OptimFanAplanatic or OptimFanWideAngle. Per-operand inputs come from the parallel arrays OpeObj,
' OpeRefY, OpeRefX, jsOpe and jeOpe. A failed trace yields 1.0E+15 instead of a measurement, and a
' code matching no case leaves ElementV as it was passed in.
Partial Module NMinterface

    ''' <summary>
    ''' Both parameters are untyped and passed ByRef, so they are Object. i indexes every
    ''' OptimizeCom operand array, and the caller must take the result from ElementV after the call;
    ''' its incoming value survives only when no case matches.
    ''' </summary>
    Public Sub OperandFunc(ByRef i, ByRef ElementV)
        Dim CODY, UY, SpaceBet As Double
        ' No0 is handed ByRef to every trace and chief-ray routine. After a ray or fan trace, a
        ' nonzero value is taken as failure and turned into 1.0E+15.
        Dim No0 As Short
        Dim PLAstC As Double
        Dim FanNumRef, EstimateEntPupl, ai, m, s, t As Short
        Dim objectX, distY, Yfan1 As Double
        Dim Xfan1 As Object
        Dim k, j As Short
        Dim PY, PhiY, IY, PX, PhiX, IX As Double
        Dim surf As Integer
        Dim angle As Double
        ' vig counts the squared terms summed in ROBUST, starting from the default zero, and
        ' becomes the divisor of the final root mean square.
        Dim vig As Double

        ' Called once per evaluation, before the Select, so every branch reads ComAnalysis values
        ' such as SysEFL, SysMag, ImgNA and the PAY family as they stand after this call.
        ComAnalysis.ParaClapOptim(1)

        ' Codes are matched as exact seven-character strings, trailing space included, so "SYSEFL"
        ' without its space would fall through every case.
        Select Case OptimizeCom.OpeType(i)
            Case "SYSEFL "
                ElementV = ComAnalysis.SysEFL
            Case "SYSPOW "
                ' Power is the reciprocal of SysEFL, so SysEFL 50 gives 0.02. When SysEFL is
                ' exactly zero, the preset 1.0E+15 stays instead of a division by zero.
                ElementV = 1.0E+15
                If ComAnalysis.SysEFL <> 0.0# Then ElementV = 1.0# / ComAnalysis.SysEFL
            Case "SYSMAG "
                ElementV = ComAnalysis.SysMag
            Case "SYSNAI "
                ElementV = ComAnalysis.ImgNA
            Case "SYSLEN "
                ' The operand's start and last surface indices bound the span handed to CalcTTL,
                ' which returns its result through SpaceBet.
                s = OptimizeCom.jsOpe(i) 'SurfStart
                t = OptimizeCom.jeOpe(i) 'SurfLast
                Call DEFINI.CalcTTL(SpaceBet, s, t)
                ElementV = SpaceBet
            Case "SYSAC2 "
                ' This branch overwrites the stored object value of operand i with zero, so any
                ' value set for it in the operand table is lost. SYSAC3 below does the same and
                ' differs only in the code string that OptimChief_SysAC receives.
                OptimizeCom.OpeObj(i) = 0.0#
                objectX = 0.0#
                distY = 0.0#
                Call OptimChief_SysAC(OptimizeCom.OpeType(i), objectX, distY, No0, PLAstC)
                ElementV = PLAstC
            Case "SYSAC3 "
                OptimizeCom.OpeObj(i) = 0.0#
                objectX = 0.0#
                distY = 0.0#
                Call OptimChief_SysAC(OptimizeCom.OpeType(i), objectX, distY, No0, PLAstC)
                ElementV = PLAstC
            Case "SYSPAY "
                ' These four cases read a per-surface ComAnalysis array at the start surface index
                ' and run no trace of their own.
                s = OptimizeCom.jsOpe(i) 'SurfStart
                ElementV = ComAnalysis.PAY(s)
            Case "SYSPCY "
                s = OptimizeCom.jsOpe(i) 'SurfStart
                ElementV = ComAnalysis.PCY(s)
            Case "SYSPAU "
                s = OptimizeCom.jsOpe(i) 'SurfStart
                ElementV = ComAnalysis.PUY(s)
            Case "SYSPCU "
                s = OptimizeCom.jsOpe(i) 'SurfStart
                ElementV = ComAnalysis.PUCY(s)
            Case "CH_DIS%"
                ' The object field comes from OpeObj(i), and distY is zero in every chief-ray
                ' case.
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Call OptimChiefFunc(OptimizeCom.OpeType(i), objectX, distY, No0)
                ' PLDist1 is neither a local nor a ByRef argument; it is read from shared state
                ' after OptimChiefFunc returns, so the result is whatever that call left there.
                ElementV = PLDist1
            Case "CH_LC2 "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                ' CH_LC2 and CH_LC3 share OptimChief_PLC, which tells them apart by the code
                ' string and returns through PLAstC.
                Call OptimChief_PLC(OptimizeCom.OpeType(i), objectX, distY, No0, PLAstC)
                ElementV = PLAstC
            Case "CH_LC3 "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Call OptimChief_PLC(OptimizeCom.OpeType(i), objectX, distY, No0, PLAstC)
                ElementV = PLAstC
            Case "SPDRAD "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                ' With RayAiming 1 and the magnitude of DEFINI.Th(0) at least 1e8, the fractional
                ' field objectX is remapped from a share of the angle FANG, taken in degrees, to a
                ' share of its tangent.
                If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 1.0E+08# Then
                    angle = ComAnalysis.FANG * objectX
                    ' Example: FANG 30 and objectX 0.5 give angle 15, then tan 15° / tan 30° =
                    ' 0.2679 / 0.5774 ≈ 0.464, which replaces objectX.
                    angle = Math.Tan(angle * Math.PI / 180.0#) / (Math.Tan(ComAnalysis.FANG * Math.PI / 180.0#))
                    objectX = angle
                End If
                k = OptimizeCom.jsOpe(i) 'SurfStart
                j = 0
                ' The flag and the pupil count from jeOpe(i) go through shared ComAnalysis fields
                ' rather than arguments, and they are set here, before OptimSPDFunc2 is called.
                ' Its return value is the operand value.
                ComAnalysis.SPDcallFlag = 0
                ComAnalysis.NpupilSPD = OptimizeCom.jeOpe(i)
                ElementV = OptimSPDFunc2(j, objectX, distY, k, No0)

            ' The single-ray cases trace one ray from field OpeObj(i), with OpeRefY(i) and
            ' OpeRefX(i) passed as Yfan1 and Xfan1. They then read a column of DEFINI.DataMemory
            ' at surface jsOpe(i).
            Case "RAYLEN "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Yfan1 = OptimizeCom.OpeRefY(i)
                Xfan1 = OptimizeCom.OpeRefX(i)
                s = OptimizeCom.jsOpe(i) 'SurfStart
                ' RayAiming 1 sends the trace through OptimRayFuncWide and any other value through
                ' OptimRayFunc. Both take the same arguments, and the results are read afterwards
                ' from DEFINI.DataMemory.
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                ' A nonzero No0 takes precedence, giving 1.0E+15 before the IERRAY check is looked
                ' at.
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 And ComAnalysis.IERRAY(2) <= s + 1 Then
                    ElementV = 1.0E+15
                Else
                    ' Column 6 at surface s is divided by the magnitude of Rn(s, 1), so the sign
                    ' of Rn is dropped. For example, 12 with Rn(s, 1) = -1.5 gives 8.
                    ElementV = DEFINI.DataMemory(s, 6) / Math.Abs(DEFINI.Rn(s, 1))
                End If
            Case "RAYTANY"
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Yfan1 = OptimizeCom.OpeRefY(i)
                Xfan1 = OptimizeCom.OpeRefX(i)
                s = OptimizeCom.jsOpe(i) 'SurfStart
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 And ComAnalysis.IERRAY(2) <= s Then
                    ElementV = 1.0E+15
                Else
                    ' Column 4 is taken in degrees and converted to radians with LibSpline.Pi()
                    ' before the tangent; a column value of 45 gives 1.
                    ElementV = System.Math.Tan(DEFINI.DataMemory(s, 4) / 180.0# * LibSpline.Pi()) 'RTNY
                End If
            Case "RAYTANX"
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Yfan1 = OptimizeCom.OpeRefY(i)
                Xfan1 = OptimizeCom.OpeRefX(i)
                s = OptimizeCom.jsOpe(i) 'SurfStart
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 And ComAnalysis.IERRAY(2) <= s Then
                    ElementV = 1.0E+15
                Else
                    ' Same rule as RAYTANY, but the tangent is taken of column 5.
                    ElementV = System.Math.Tan(DEFINI.DataMemory(s, 5) / 180.0# * LibSpline.Pi()) 'RTNX
                End If
            Case "RAYCOY "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Yfan1 = OptimizeCom.OpeRefY(i)
                Xfan1 = OptimizeCom.OpeRefX(i)
                s = OptimizeCom.jsOpe(i) 'SurfStart
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 And ComAnalysis.IERRAY(2) <= s Then
                    ElementV = 1.0E+15
                Else
                    ' Column 1 at surface s is returned as it stands; RAYCOX below reads column 2
                    ' the same way.
                    ElementV = DEFINI.DataMemory(s, 1) 'RY
                End If
            Case "RAYCOX "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Yfan1 = OptimizeCom.OpeRefY(i)
                Xfan1 = OptimizeCom.OpeRefX(i)
                s = OptimizeCom.jsOpe(i) 'SurfStart
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 And ComAnalysis.IERRAY(2) <= s Then
                    ElementV = 1.0E+15
                Else
                    ElementV = DEFINI.DataMemory(s, 2) 'RX
                End If
            Case "CH_ASM "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Call OptimChiefFunc(OptimizeCom.OpeType(i), objectX, distY, No0)
                ' Like CH_DIS%, the result is the shared variable PLAstY1 left by OptimChiefFunc
                ' rather than a ByRef output.
                ElementV = PLAstY1
            Case "CH_ASS "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                ' CH_ASS, CH_ASD and CH_ASZ run the same call and differ only by the code string
                ' OptimChief_DisAst receives.
                Call OptimChief_DisAst(OptimizeCom.OpeType(i), objectX, distY, No0, PLAstC)
                ElementV = PLAstC
            Case "CH_ASD "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Call OptimChief_DisAst(OptimizeCom.OpeType(i), objectX, distY, No0, PLAstC)
                ElementV = PLAstC
            Case "CH_ASZ "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Call OptimChief_DisAst(OptimizeCom.OpeType(i), objectX, distY, No0, PLAstC)
                ElementV = PLAstC
            Case "RAYIANG"
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Yfan1 = OptimizeCom.OpeRefY(i)
                Xfan1 = OptimizeCom.OpeRefX(i)
                s = OptimizeCom.jsOpe(i) 'SurfStart
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 And ComAnalysis.IERRAY(2) <= s Then
                    ElementV = 1.0E+15
                Else
                    ' RAYIANG and RAYRANG read columns 7 and 8 at surface s, the same two columns
                    ' that ROBUST later sums in squares.
                    ElementV = DEFINI.DataMemory(s, 7) 'PHIY
                End If
            Case "RAYRANG"
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Yfan1 = OptimizeCom.OpeRefY(i)
                Xfan1 = OptimizeCom.OpeRefX(i)
                s = OptimizeCom.jsOpe(i) 'SurfStart
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 And ComAnalysis.IERRAY(2) <= s Then
                    ElementV = 1.0E+15
                Else
                    ElementV = DEFINI.DataMemory(s, 8) 'PHIX
                End If
            Case "RAY_DY "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Yfan1 = OptimizeCom.OpeRefY(i)
                Xfan1 = OptimizeCom.OpeRefX(i)
                ' The relative-ray cases ignore jsOpe(i) and always read surface DEFINI.Msurf.
                s = DEFINI.Msurf
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                Else
                    ' DEFINI.ChiefMemory is not written in this sub, so it holds whatever an
                    ' earlier call stored. For example, ray Y 0.3 and ChiefMemory(1) 0.1 give 0.2.
                    ElementV = DEFINI.DataMemory(s, 1) - DEFINI.ChiefMemory(1) 'RY
                End If
            Case "RAY_DX "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Yfan1 = OptimizeCom.OpeRefY(i)
                Xfan1 = OptimizeCom.OpeRefX(i)
                s = DEFINI.Msurf
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                Else
                    ElementV = DEFINI.DataMemory(s, 2) - DEFINI.ChiefMemory(2) 'RX
                End If
            Case "RAY_DR "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Yfan1 = OptimizeCom.OpeRefY(i)
                Xfan1 = OptimizeCom.OpeRefX(i)
                s = DEFINI.Msurf
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                Else
                    ' Both the Y and X terms are taken relative to the chief ray. With Y 0.3, chief
                    ' Y 0.1, X 0.15 and chief X 0, the result is Sqrt(0.04 + 0.0225)
                    ' = 0.25.
                    ElementV = (DEFINI.DataMemory(s, 1) - DEFINI.ChiefMemory(1)) ^ 2 + (DEFINI.DataMemory(s, 2) - DEFINI.ChiefMemory(2)) ^ 2
                    ElementV = Math.Sqrt(ElementV) ';  RD
                End If
            Case "YFANDY "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                PY = OptimizeCom.OpeRefY(i)
                PhiY = OptimizeCom.OpeRefX(i)
                ' For fans, the start surface goes to m and the jeOpe(i) index goes to IY, a
                ' Double taken from a Short. OpeRefY and OpeRefX fill PY and PhiY for Y fans, and
                ' PX and PhiX for X fans.
                IY = OptimizeCom.jeOpe(i)
                m = OptimizeCom.jsOpe(i) 'SurfStart
                ' FanNumRef selects the fan variant: 0 for YFANDY and YFANMAX, 1 for XFANDX and
                ' XFANMAX, 2 for YFANDYA and 3 for XFANDXA. EstimateEntPupl 0 and ai 1 are the
                ' same in every fan case.
                FanNumRef = 0
                EstimateEntPupl = 0
                ai = 1
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimFanWideAngle(OptimizeCom.OpeType(i), FanNumRef, EstimateEntPupl, ai, No0, objectX, PY, PhiY, IY, m, CODY, UY)
                Else
                    Call OptimFanAplanatic(OptimizeCom.OpeType(i), FanNumRef, EstimateEntPupl, ai, No0, objectX, PY, PhiY, IY, m, CODY, UY)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                Else
                    ' The D cases return CODY and the MAX cases return UY. The X-fan cases reuse
                    ' the same two output variables.
                    ElementV = CODY
                End If
            Case "YFANDYA"
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                PY = OptimizeCom.OpeRefY(i)
                PhiY = OptimizeCom.OpeRefX(i)
                IY = OptimizeCom.jeOpe(i)
                m = OptimizeCom.jsOpe(i) 'SurfStart
                FanNumRef = 2
                EstimateEntPupl = 0
                ai = 1
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimFanWideAngle(OptimizeCom.OpeType(i), FanNumRef, EstimateEntPupl, ai, No0, objectX, PY, PhiY, IY, m, CODY, UY)
                Else
                    Call OptimFanAplanatic(OptimizeCom.OpeType(i), FanNumRef, EstimateEntPupl, ai, No0, objectX, PY, PhiY, IY, m, CODY, UY)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                Else
                    ElementV = CODY
                End If
            Case "XFANDX "
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                PX = OptimizeCom.OpeRefY(i)
                PhiX = OptimizeCom.OpeRefX(i)
                IX = OptimizeCom.jeOpe(i)
                m = OptimizeCom.jsOpe(i) 'SurfStart
                FanNumRef = 1
                EstimateEntPupl = 0
                ai = 1
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimFanWideAngle(OptimizeCom.OpeType(i), FanNumRef, EstimateEntPupl, ai, No0, objectX, PX, PhiX, IX, m, CODY, UY)
                Else
                    Call OptimFanAplanatic(OptimizeCom.OpeType(i), FanNumRef, EstimateEntPupl, ai, No0, objectX, PX, PhiX, IX, m, CODY, UY)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                Else
                    ElementV = CODY
                End If
            Case "XFANDXA"
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                PX = OptimizeCom.OpeRefY(i)
                PhiX = OptimizeCom.OpeRefX(i)
                IX = OptimizeCom.jeOpe(i)
                m = OptimizeCom.jsOpe(i) 'SurfStart
                FanNumRef = 3
                EstimateEntPupl = 0
                ai = 1
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimFanWideAngle(OptimizeCom.OpeType(i), FanNumRef, EstimateEntPupl, ai, No0, objectX, PX, PhiX, IX, m, CODY, UY)
                Else
                    Call OptimFanAplanatic(OptimizeCom.OpeType(i), FanNumRef, EstimateEntPupl, ai, No0, objectX, PX, PhiX, IX, m, CODY, UY)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                Else
                    ElementV = CODY
                End If
            Case "YFANMAX"
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                PY = OptimizeCom.OpeRefY(i)
                PhiY = OptimizeCom.OpeRefX(i)
                IY = OptimizeCom.jeOpe(i)
                m = OptimizeCom.jsOpe(i) 'SurfStart
                FanNumRef = 0
                EstimateEntPupl = 0
                ai = 1
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimFanWideAngle(OptimizeCom.OpeType(i), FanNumRef, EstimateEntPupl, ai, No0, objectX, PY, PhiY, IY, m, CODY, UY)
                Else
                    Call OptimFanAplanatic(OptimizeCom.OpeType(i), FanNumRef, EstimateEntPupl, ai, No0, objectX, PY, PhiY, IY, m, CODY, UY)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                Else
                    ElementV = UY
                End If
            Case "XFANMAX"
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                PX = OptimizeCom.OpeRefY(i)
                PhiX = OptimizeCom.OpeRefX(i)
                IX = OptimizeCom.jeOpe(i)
                m = OptimizeCom.jsOpe(i) 'SurfStart
                FanNumRef = 1
                EstimateEntPupl = 0
                ai = 1
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimFanWideAngle(OptimizeCom.OpeType(i), FanNumRef, EstimateEntPupl, ai, No0, objectX, PX, PhiX, IX, m, CODY, UY)
                Else
                    Call OptimFanAplanatic(OptimizeCom.OpeType(i), FanNumRef, EstimateEntPupl, ai, No0, objectX, PX, PhiX, IX, m, CODY, UY)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                Else
                    ElementV = UY
                End If
            Case "RAYCODY"
                objectX = OptimizeCom.OpeObj(i)
                distY = 0.0#
                Yfan1 = OptimizeCom.OpeRefY(i)
                Xfan1 = OptimizeCom.OpeRefX(i)
                s = OptimizeCom.jsOpe(i) 'SurfStart
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                ElseIf ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                Else
                    ' Like RAY_DY, this ignores IERRAY(2). It reads surface s and subtracts
                    ' ComAnalysis.ChiefCOY(s) instead of ChiefMemory.
                    ElementV = DEFINI.DataMemory(s, 1) - ComAnalysis.ChiefCOY(s)
                End If
                '
            Case "ROBUST "
                ' ROBUST traces four rays: field 0 at Y 1, then field 1 at Y F1VigYU, at Y F1VigYL
                ' and at X F1VigXU. After each trace it adds the squares of columns 7 and 8 over
                ' the qualifying surfaces, then takes the root mean square over the count.
                objectX = 0.0#
                distY = 0.0#
                Yfan1 = 1.0#
                Xfan1 = 0.0#
                ' ElementV accumulates across all four traces, so it must start from zero here.
                ElementV = 0.0#
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                    ' Exit Sub leaves at the first failure with 1.0E+15, so IRobust and RobustMsg
                    ' are not touched in this evaluation.
                    Exit Sub
                End If
                If ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                    Exit Sub
                End If
                ' Surfaces 1 to Msurf - 1 are scanned, so neither surface 0 nor surface Msurf
                ' contributes.
                For surf = 1 To DEFINI.Msurf - 1
                    ' A surface counts only when its Rn magnitude differs from the previous
                    ' surface's. Equal magnitudes are skipped and add nothing to the sum or the
                    ' count.
                    If Math.Abs(DEFINI.Rn(surf - 1, 1)) <> Math.Abs(DEFINI.Rn(surf, 1)) Then
                        ElementV = ElementV + DEFINI.DataMemory(surf, 7) ^ 2 + DEFINI.DataMemory(surf, 8) ^ 2
                        ' Two terms, columns 7 and 8, were just added, so the count grows by two
                        ' to keep the mean per term.
                        vig = vig + 2 'Vignetting
                    End If
                Next surf
                '
                objectX = 1.0#
                distY = 0.0#
                ' The Y coordinate comes from ComAnalysis.F1VigYU here and from F1VigYL in the
                ' next trace. The last trace puts F1VigXU in X, with Y zero.
                Yfan1 = ComAnalysis.F1VigYU
                Xfan1 = 0.0#
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                    Exit Sub
                End If
                If ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                    Exit Sub
                End If
                For surf = 1 To DEFINI.Msurf - 1
                    If Math.Abs(DEFINI.Rn(surf - 1, 1)) <> Math.Abs(DEFINI.Rn(surf, 1)) Then
                        ElementV = ElementV + DEFINI.DataMemory(surf, 7) ^ 2 + DEFINI.DataMemory(surf, 8) ^ 2
                        vig = vig + 2 'Vignetting
                    End If
                Next surf
                '
                objectX = 1.0#
                distY = 0.0#
                Yfan1 = ComAnalysis.F1VigYL
                Xfan1 = 0.0#
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                    Exit Sub
                End If
                If ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                    Exit Sub
                End If
                For surf = 1 To DEFINI.Msurf - 1
                    If Math.Abs(DEFINI.Rn(surf - 1, 1)) <> Math.Abs(DEFINI.Rn(surf, 1)) Then
                        ElementV = ElementV + DEFINI.DataMemory(surf, 7) ^ 2 + DEFINI.DataMemory(surf, 8) ^ 2
                        vig = vig + 2 'Vignetting
                    End If
                Next surf
                '
                objectX = 1.0#
                distY = 0.0#
                Yfan1 = 0.0#
                Xfan1 = ComAnalysis.F1VigXU
                If ComAnalysis.RayAiming = 1 Then
                    Call OptimRayFuncWide(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                Else
                    Call OptimRayFunc(OptimizeCom.OpeType(i), objectX, distY, Yfan1, Xfan1, No0)
                End If
                If No0 <> 0 Then
                    ElementV = 1.0E+15
                    Exit Sub
                End If
                If ComAnalysis.IERRAY(1) <> 0 Then
                    ElementV = 1.0E+15
                    Exit Sub
                End If
                For surf = 1 To DEFINI.Msurf - 1
                    If Math.Abs(DEFINI.Rn(surf - 1, 1)) <> Math.Abs(DEFINI.Rn(surf, 1)) Then
                        ElementV = ElementV + DEFINI.DataMemory(surf, 7) ^ 2 + DEFINI.DataMemory(surf, 8) ^ 2
                        vig = vig + 2 'Vignetting
                    End If
                Next surf
                '
                ElementV = System.Math.Sqrt(ElementV / vig)
                ' This is reached only when all four traces succeed. IRobust is set to 1, and
                ' RobustMsg records the three off-axis ray coordinates.
                ComAnalysis.IRobust = 1
                ' Language "ENG" gives the English text, and any other value gives the Japanese
                ' one. Both format the coordinates with "0.000", so 0.5 shows as 0.500.
                If ComAnalysis.Language = "ENG" Then
                    ComAnalysis.RobustMsg = "[Note] The ray coordinates of Off-Axis object for ROBUST are "
                    ComAnalysis.RobustMsg = ComAnalysis.RobustMsg & "(" & ComAnalysis.F1VigYL.ToString("0.000") _
                         & ", 0.000), (" & ComAnalysis.F1VigYU.ToString("0.000") & ", 0.000) and "
                    ComAnalysis.RobustMsg = ComAnalysis.RobustMsg & "(0.000, " & ComAnalysis.F1VigXU.ToString("0.000") & ")."
                Else
                    ComAnalysis.RobustMsg = "[注] 評価要素ROBUSTに使われている軸外光線の入射座標は、"
                    ComAnalysis.RobustMsg = ComAnalysis.RobustMsg & "(" & ComAnalysis.F1VigYL.ToString("0.000") _
                         & ", 0.000)、(" & ComAnalysis.F1VigYU.ToString("0.000") & ", 0.000)および"
                    ComAnalysis.RobustMsg = ComAnalysis.RobustMsg & "(0.000, " & ComAnalysis.F1VigXU.ToString("0.000") & "）です。"
                End If
            Case "GE_ESCF"
                ' GE_ESCF is computed by EscapeF from OptimizeCom.GeC and VariabXL, with no trace
                ' and no other operand field of i.
                ElementV = EscapeF(OptimizeCom.GeC, OptimizeCom.VariabXL)
        End Select

    End Sub


End Module
