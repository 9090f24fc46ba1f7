' Traces two paraxial rays, one axial and one chief, through every surface using a running 2×2
' system matrix, and fills the shared per-surface arrays PAY/PUY and PCY/PUCY with heights and
' slopes. Solve routines use these traces to back-compute a radius or thickness that meets a
' target slope or height. Pickup routines copy scaled radius, thickness or glass data from a
' reference surface. The Edit variants then write those results into the lens grid and mark the
' cells. All routines share module-level arrays indexed by surface (0 = object, Msurf = last), so
' each trace must be rerun after any of those arrays change.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Module ComAnalysis
    '********** 解析 **********
    '解析結果に関する宣言

    ' カード 1. システム

    ' カード 2. 光束指定
    ' カード 3. 限定光束

    ' カード 5. 長さの単位など

    '                            1:数値, 2:近軸像面, 3:新焦点距離, 4:新物体距離 5:新倍率
    '                            1:数値, 2:近軸像面, 3:新焦点距離, 4:新物体距離 5:新倍率
    '   第1引数:(計算[連動]対象面) 第2引数:(1:曲率, 2:面間隔, 3:ガラス材質)　
    '                          第1引数は	開口絞り状態(1:外径固定, 2:内外径固定, 3:自由)
    '                          第2引数は	開口絞り面番号
    '                         第1引数が1(=有り)である場合、
    '                         第2引数に記録された面番号からのデータが毎回面数最新値に更新できてない.

    '近軸光線計算
    Public Sub ParaClap(ByRef ParaOnly As Object)
        ' Full paraxial trace from surface 1 to the final surface. The matrix (HxL1, HyL1; PxL1,
        ' PyL1) maps the ray's height at surface 1 and its object-space slope to the height at the
        ' current surface and the reduced angle after it.
        Dim i As Short
        Dim HxL1, HyL1, PoL1, PxL1, PyL1 As Double
        Dim Fd, Gd, Fe, Ge As Double
        '変倍計算用複合行列の要素
        Dim Hx, Hy, Po, Px, Py As Double
        '近軸光線計算用複合行列の要素
        '1面から結像面までの計算
        HxL1 = 1
        HyL1 = 0
        ' Starts with refraction at surface 1 alone. For example, Rn(0,1)=1, Rn(1,1)=1.5 and
        ' cv(1)=0.01 give a power term of -0.005.
        PxL1 = -(Rn(1, 1) - Rn(0, 1)) * cv(1)
        PyL1 = 1

        PAY(0) = 0
        PAY(1) = SAY1
        ' Object-space slope of the axial ray, which rises from height 0 at the object to SAY1
        ' over the distance Th(0); a very large Th(0) makes it nearly zero.
        PUY(0) = SAY1 / Th(0)
        PUY(1) = (PxL1 * PAY(1) + PyL1 * PUY(0)) / Rn(1, 1)
        '入射光線の場合の処理を追加
        If IncidentTelecen = 1 Then
            ' A telecentric input makes the chief ray parallel to the axis, so its slope PUCY(0)
            ' below becomes 0.
            SCY1 = SCY0
        ElseIf EntPupil = 0 Then
            ' With no entrance pupil given, the chief ray is aimed at the axis at surface 1.
            SCY1 = 0
        End If
        PCY(0) = SCY0
        PCY(1) = SCY1
        PUCY(0) = (SCY1 - SCY0) / Th(0)
        PUCY(1) = (PxL1 * PCY(1) + PyL1 * PUCY(0)) / Rn(1, 1)
        ' PACY holds the sum of the absolute axial and chief heights at each surface.
        PACY(0) = System.Math.Abs(PCY(0))
        PACY(1) = System.Math.Abs(PAY(1)) + System.Math.Abs(PCY(1))

        For i = 1 To Msurf - 1
            '面間隔行列
            Fd = Th(i)
            If i = Msurf - 1 Then
                ' For the last gap, Th(Msurf) is added to Th(Msurf-1), so the final plane lies at
                ' their combined distance from surface Msurf-1.
                Fd = Th(i) + Th(Msurf)
            End If
            Fe = 1
            '屈折行列
            Gd = Fd / Rn(i, 1)
            ' Ge is the power of the next surface. Gd is the thickness divided by the index, so
            ' the product transfer-then-refract is [1, Gd; Ge, Gd*Ge+1].
            Ge = -(Rn(i + 1, 1) - Rn(i, 1)) * cv(i + 1)
            '
            Hx = Gd * Ge + 1
            ' The new cumulative matrix is that product times the previous one. The new values go
            ' into temporaries first so that the old row values are not overwritten while they are
            ' still in use.
            Hy = Fe * HxL1 + Gd * PxL1
            Po = Fe * HyL1 + Gd * PyL1
            Px = Ge * HxL1 + Hx * PxL1
            Py = Ge * HyL1 + Hx * PyL1
            HxL1 = Hy
            HyL1 = Po
            PxL1 = Px
            PyL1 = Py
            '
            PAY(i + 1) = HxL1 * PAY(1) + HyL1 * PUY(0)
            ' Each angle is the reduced angle divided by the index after surface i+1. The heights
            ' use the same matrix applied to the surface-1 inputs of each ray.
            PUY(i + 1) = (PxL1 * PAY(1) + PyL1 * PUY(0)) / Rn(i + 1, 1)
            PCY(i + 1) = HxL1 * PCY(1) + HyL1 * PUCY(0)
            PUCY(i + 1) = (PxL1 * PCY(1) + PyL1 * PUCY(0)) / Rn(i + 1, 1)
            PACY(i + 1) = System.Math.Abs(PAY(i + 1)) + System.Math.Abs(PCY(i + 1))
        Next i

        'Modifiedによる連動を含む面間隔及び倍率のデータ計算
        If ParaOnly = 0 Then
            ' ParaOnly is late-bound (Option Strict Off). Only the value 0 triggers the
            ' per-surface follow-up for surfaces 1 to Msurf.
            For i = 1 To Msurf
                Call setCAcom(i)
            Next i
        End If
    End Sub

    '近軸光線計算
    Public Sub ParaClapOptim(ByRef ParaOnly As Object)
        ' Performs the same trace as ParaClap, but its follow-up pass calls setCAcomOptim instead
        ' of setCAcom.
        Dim i As Short
        Dim HxL1, HyL1, PoL1, PxL1, PyL1 As Double
        Dim Fd, Gd, Fe, Ge As Double
        '変倍計算用複合行列の要素
        Dim Hx, Hy, Po, Px, Py As Double
        '近軸光線計算用複合行列の要素
        '1面から結像面までの計算
        HxL1 = 1
        HyL1 = 0
        PxL1 = -(Rn(1, 1) - Rn(0, 1)) * cv(1)
        PyL1 = 1

        PAY(0) = 0
        PAY(1) = SAY1
        PUY(0) = SAY1 / Th(0)
        PUY(1) = (PxL1 * PAY(1) + PyL1 * PUY(0)) / Rn(1, 1)
        '入射光線の場合の処理を追加
        If IncidentTelecen = 1 Then
            SCY1 = SCY0
        ElseIf EntPupil = 0 Then
            SCY1 = 0
        End If
        PCY(0) = SCY0
        PCY(1) = SCY1
        PUCY(0) = (SCY1 - SCY0) / Th(0)
        PUCY(1) = (PxL1 * PCY(1) + PyL1 * PUCY(0)) / Rn(1, 1)
        PACY(0) = System.Math.Abs(PCY(0))
        PACY(1) = System.Math.Abs(PAY(1)) + System.Math.Abs(PCY(1))

        For i = 1 To Msurf - 1
            '面間隔行列
            Fd = Th(i)
            If i = Msurf - 1 Then
                Fd = Th(i) + Th(Msurf)
            End If
            Fe = 1
            '屈折行列
            Gd = Fd / Rn(i, 1)
            Ge = -(Rn(i + 1, 1) - Rn(i, 1)) * cv(i + 1)
            '
            Hx = Gd * Ge + 1
            Hy = Fe * HxL1 + Gd * PxL1
            Po = Fe * HyL1 + Gd * PyL1
            Px = Ge * HxL1 + Hx * PxL1
            Py = Ge * HyL1 + Hx * PyL1
            HxL1 = Hy
            HyL1 = Po
            PxL1 = Px
            PyL1 = Py
            '
            PAY(i + 1) = HxL1 * PAY(1) + HyL1 * PUY(0)
            PUY(i + 1) = (PxL1 * PAY(1) + PyL1 * PUY(0)) / Rn(i + 1, 1)
            PCY(i + 1) = HxL1 * PCY(1) + HyL1 * PUCY(0)
            PUCY(i + 1) = (PxL1 * PCY(1) + PyL1 * PUCY(0)) / Rn(i + 1, 1)
            PACY(i + 1) = System.Math.Abs(PAY(i + 1)) + System.Math.Abs(PCY(i + 1))
        Next i

        'Modifiedによる連動を含む面間隔及び倍率のデータ計算
        If ParaOnly = 0 Then
            For i = 1 To Msurf
                Call setCAcomOptim(i)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Runs every solve, then copies each solved radius (column 0) and/or thickness (column 2) into
    ''' grid row i. It marks the neighbouring column with "S" and closes SolveOption for each solved
    ''' surface.
    ''' </summary>
    Public Sub CalEditForSolves()
        'Solveの飼い休める毎面のRdあるいはThデータ計算

        Call CalcForSolves()

        '対応するセルへのセット
        Dim i As Integer
        Dim Tmp As Double
        For i = 1 To Msurf - 1
            If iSolvCv(i) = 1 And iSolvTh(i) = 0 Then
                '曲率半径を求める場合
                SolveOption.Close()
                Tmp = Rd(i)
                ' Reads the value back from the Rd/Th arrays after CalcForSolves has updated them,
                ' so the grid shows the solved result formatted by LenDot6format.
                MIVIRO.Lens.Rows(i).Cells(0).Value = LenDot6format(Tmp)
                MIVIRO.Lens(1, i).Value = "S"
            ElseIf iSolvCv(i) = 0 And iSolvTh(i) = 1 Then
                '面間隔データを求める場合
                SolveOption.Close()
                Tmp = Th(i)
                MIVIRO.Lens.Rows(i).Cells(2).Value = LenDot6format(Tmp)
                MIVIRO.Lens(3, i).Value = "S"
            ElseIf iSolvCv(i) = 1 And iSolvTh(i) = 1 Then
                '両方の場合
                SolveOption.Close()
                '曲率半径
                Tmp = Rd(i)
                MIVIRO.Lens.Rows(i).Cells(0).Value = LenDot6format(Tmp)
                MIVIRO.Lens(1, i).Value = "S"
                '面間隔
                Tmp = Th(i)
                MIVIRO.Lens.Rows(i).Cells(2).Value = LenDot6format(Tmp)
                MIVIRO.Lens(3, i).Value = "S"
            End If
        Next

    End Sub

    ''' <summary>
    ''' Applies pickups in ascending surface order. A pickup whose reference surface was updated
    ''' earlier in this pass sees the new value, while a reference to a later surface sees its old
    ''' value.
    ''' </summary>
    Public Sub CalcForPikups()
        'Pickupにより被定義面の面間隔、曲率半径、屈折率の計算
        Dim iTmpRefSurf As Short
        Dim iTmpRTG As Short
        Dim j As Short
        ' iPickSurf, iPickRTG and tempPickCoef are module-level variables shared with
        ' CalEditForPikups, not locals.
        For iPickSurf = 1 To Msurf - 1
            For iPickRTG = 1 To 3
                'pickcoefが0のデータは無視する。(1:曲率半径 2:面間隔 3:硝材)
                tempPickCoef = PickCoef(iPickSurf, iPickRTG)
                If tempPickCoef <> 0 Then
                    'レファレンス面
                    iTmpRefSurf = PickRefSurf(iPickSurf, iPickRTG)
                    If iPickRTG = 1 Then
                        '1:曲率半径を求める場合
                        Rd(iPickSurf) = tempPickCoef * Rd(iTmpRefSurf)
                        ' Rd and cv are both multiplied by the same coefficient.
                        cv(iPickSurf) = tempPickCoef * cv(iTmpRefSurf)
                        'IASPV(iPickSurf)=　0 のデータは無意味.→　0ではない場合となる場合のみ処理している。
                        If (IASPV(iTmpRefSurf) <> 0) Then
                            ' Aspheric data is copied only when the reference surface has a
                            ' nonzero IASPV. The conic value is copied unscaled, and the four
                            ' coefficients are multiplied by tempPickCoef.
                            IASPV(iPickSurf) = IASPV(iTmpRefSurf)
                            Conic(iPickSurf) = Conic(iTmpRefSurf)
                            ASPV(iPickSurf, 1) = tempPickCoef * ASPV(iTmpRefSurf, 1)
                            ASPV(iPickSurf, 2) = tempPickCoef * ASPV(iTmpRefSurf, 2)
                            ASPV(iPickSurf, 3) = tempPickCoef * ASPV(iTmpRefSurf, 3)
                            ASPV(iPickSurf, 4) = tempPickCoef * ASPV(iTmpRefSurf, 4)
                        End If
                    ElseIf iPickRTG = 2 Then
                        '2:面間隔を求める場合
                        Th(iPickSurf) = tempPickCoef * Th(iTmpRefSurf)
                    ElseIf iPickRTG = 3 Then
                        '3:屈折率を求める場合
                        GLname(iPickSurf) = GLname(iTmpRefSurf)
                        For j = 1 To Nwave
                            Rn(iPickSurf, j) = Rn(iTmpRefSurf, j)
                            ' Keeps the glass index but gives it the sign of the preceding
                            ' medium's index, per wavelength. For example, 1.5 copied after a
                            ' medium of -1.0 becomes -1.5.
                            If Rn(iPickSurf - 1, j) >= 0 Then
                                Rn(iPickSurf, j) = System.Math.Abs(Rn(iPickSurf, j))
                            Else
                                Rn(iPickSurf, j) = -System.Math.Abs(Rn(iPickSurf, j))
                            End If
                        Next
                    End If
                End If
            Next
        Next iPickSurf
    End Sub

    ''' <summary>
    ''' Recomputes the pickups and then walks the same surface/kind loop to write the picked-up
    ''' values into the grid, marking the neighbouring column with "P".
    ''' </summary>
    Public Sub CalEditForPikups()

        '連動の対応するセルへのセット
        '曲率半径と面間隔のTrace準備計算、Pickup関連計算
        CalcForPikups()

        Dim i As Short
        Dim Tmp As Double
        Dim TmpStr As String
        Dim j As Short
        Dim iTmpRefSurf As Short
        Dim iTmpRTG As Short
        For iPickSurf = 1 To Msurf - 1
            For iPickRTG = 1 To 3
                'pickcoefが0のデータは無視する。(1:曲率半径 2:面間隔 3:硝材)
                tempPickCoef = PickCoef(iPickSurf, iPickRTG)
                If tempPickCoef <> 0 Then
                    'レファレンス面
                    iTmpRefSurf = PickRefSurf(iPickSurf, iPickRTG)
                    If iPickRTG = 1 Then
                        '1:曲率半径を求める場合
                        Tmp = Rd(iPickSurf)
                        MIVIRO.Lens.Rows(iPickSurf).Cells(0).Value = LenDot6format(Tmp)
                        MIVIRO.Lens.Rows(iPickSurf).Cells(1).Value = "P"

                        ' Called only after a radius pickup, once the grid cell has been updated.
                        Call DEFINI.setSPcom(iPickSurf)
                    ElseIf iPickRTG = 2 Then
                        '2:面間隔を求める場合
                        Tmp = Th(iPickSurf)
                        MIVIRO.Lens.Rows(iPickSurf).Cells(2).Value = LenDot6format(Tmp)
                        MIVIRO.Lens.Rows(iPickSurf).Cells(3).Value = "P"

                    ElseIf iPickRTG = 3 Then
                        '3:屈折率を求める場合
                        TmpStr = GLname(iPickSurf)
                        MIVIRO.Lens.Rows(iPickSurf).Cells(4).Value = TmpStr
                        MIVIRO.Lens.Rows(iPickSurf).Cells(5).Value = "P"

                        For j = 1 To Nwave
                            Tmp = Rn(iPickSurf, j)
                            ' Index columns start at 6, one per wavelength, and are made read-only
                            ' because their values come from the reference surface.
                            MIVIRO.Lens.Rows(iPickSurf).Cells(5 + j).Value = LenDot6format(Tmp)
                            '材料屈折率の変更不能の色に変更
                            MIVIRO.Lens(5 + j, iPickSurf).ReadOnly = True
                        Next
                    End If
                End If
            Next
        Next iPickSurf

    End Sub
    ''' <summary>
    ''' Solves a single surface i. Each solve first reruns ParaxForSolve, so PAY/PUY reflect the
    ''' current lens data.
    ''' </summary>
    Public Sub CalcForSolv_i(ByRef i As Short)
        Dim Rinput, Thinput, CvWork, RdWork, AxisUD, AxisHT, ThWork As Double
        '1面に於ける曲率半径RD及び面間隔データTHの計算を行う。

        If iSolvCv(i) = 1 And iSolvTh(i) = 0 Then
            '曲率半径を求める場合
            Call ParaxForSolve()
            AxisUD = CvSolV(i)
            Call CalcCvForSolve(i, AxisUD, RdWork, CvWork)
            '
            cv(i) = CvWork
            Rd(i) = RdWork
        ElseIf iSolvCv(i) = 0 And iSolvTh(i) = 1 Then
            '面間隔データを求める場合
            Call ParaxForSolve()
            AxisHT = ThSolV(i)
            Call CalcThForSolve(i, AxisHT, ThWork)
            '
            Th(i) = ThWork
        ElseIf iSolvCv(i) = 1 And iSolvTh(i) = 1 Then
            '両方の場合
            Call ParaxForSolve()
            AxisUD = CvSolV(i)
            Call CalcCvForSolve(i, AxisUD, RdWork, CvWork)
            '
            cv(i) = CvWork
            Rd(i) = RdWork
            ' The trace is rerun after the new curvature, so the thickness solve uses the angles
            ' produced by the just-solved radius.
            Call ParaxForSolve()
            AxisHT = ThSolV(i)
            Call CalcThForSolve(i, AxisHT, ThWork)
            '
            Th(i) = ThWork
        End If
    End Sub

    ''' <summary>
    ''' Solves surfaces 1 to Msurf-1 in order. Each one reruns the full trace, so later solves see
    ''' the values set for earlier surfaces.
    ''' </summary>
    Public Sub CalcForSolves()
        Dim i As Integer
        Dim Rinput, Thinput, CvWork, RdWork, AxisUD, AxisHT, ThWork As Double
        Dim k As Short
        '1面から結像面までの計算
        For i = 1 To Msurf - 1
            If iSolvCv(i) = 1 And iSolvTh(i) = 0 Then
                '曲率半径を求める場合
                Call ParaxForSolve()
                AxisUD = CvSolV(i)
                ' CalcCvForSolve takes a ByRef Short, so i (an Integer) is passed through k and
                ' copied back.
                k = i
                Call CalcCvForSolve(k, AxisUD, RdWork, CvWork)
                i = k
                cv(i) = CvWork
                Rd(i) = RdWork
            ElseIf iSolvCv(i) = 0 And iSolvTh(i) = 1 Then
                '面間隔データを求める場合
                Call ParaxForSolve()
                AxisHT = ThSolV(i)
                Call CalcThForSolve(i, AxisHT, ThWork)
                Th(i) = ThWork
            ElseIf iSolvCv(i) = 1 And iSolvTh(i) = 1 Then
                '両方の場合
                Call ParaxForSolve()
                AxisUD = CvSolV(i)
                k = i
                Call CalcCvForSolve(k, AxisUD, RdWork, CvWork)
                i = k
                cv(i) = CvWork
                Rd(i) = RdWork
                Call ParaxForSolve()
                AxisHT = ThSolV(i)
                Call CalcThForSolve(i, AxisHT, ThWork)
                Th(i) = ThWork
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds the radius that bends the axial ray to the target slope AxisUD after surface i, from
    ''' n'u' = nu - y(n'-n)c. For example, n=1, n'=1.5, incoming slope 0, height 1 and AxisUD=-0.01
    ''' give a denominator of -0.015, so RdWork=33.333 and CvWork=0.03.
    ''' </summary>
    Public Sub CalcCvForSolve(ByRef i As Short, ByRef AxisUD As Double, ByRef RdWork As Double, ByRef CvWork As Double)
        '近軸像面に曲率半径を後退させる
        RdWork = Rn(i, 1) * AxisUD - Rn(i - 1, 1) * PUY(i - 1)
        If RdWork = 0 Then
            CvWork = 0
        ElseIf -0.000001 < RdWork And RdWork <= 0 Then
            RdWork = 0
            CvWork = 0
        ElseIf 0 <= RdWork And RdWork < 0.000001 Then
            RdWork = 0
            CvWork = 0
        Else
            ' The height at surface i is found by carrying the ray at surface i-1 across Th(i-1)
            ' with slope PUY(i-1).
            RdWork = (PAY(i - 1) + Th(i - 1) * PUY(i - 1)) * (Rn(i - 1, 1) - Rn(i, 1)) / RdWork
            CvWork = 1 / RdWork
        End If
    End Sub
    ''' <summary>
    ''' Finds the gap after surface i at which the axial ray reaches height AxisHT. For example,
    ''' PAY(i)=2, PUY(i)=-0.1 and AxisHT=0 give ThWork=20.
    ''' </summary>
    Public Sub CalcThForSolve(ByRef i As Object, ByRef AxisHT As Object, ByRef ThWork As Object)
        ' If the slope is zero the target height is never reached, so 1e15 stands in as the
        ' distance.
        ThWork = 1.0E+15
        If PUY(i) <> 0 Then
            ThWork = (AxisHT - PAY(i)) / PUY(i)
        End If
    End Sub
    ''' <summary>
    ''' Performs the same trace as ParaClap without the per-surface follow-up, for use inside the
    ''' solve loops.
    ''' </summary>
    Public Sub ParaxForSolve()

        '近軸光線計算
        Dim i As Short
        Dim HxL1, HyL1, PoL1, PxL1, PyL1 As Double
        Dim Fd, Gd, Fe, Ge As Double
        '変倍計算用複合行列の要素
        Dim Hx, Hy, Po, Px, Py As Double

        '近軸光線計算用複合行列の要素
        '1面から結像面までの計算
        HxL1 = 1
        HyL1 = 0
        PxL1 = -(Rn(1, 1) - Rn(0, 1)) * cv(1)
        PyL1 = 1

        PAY(0) = 0
        PAY(1) = SAY1
        PUY(0) = SAY1 / Th(0)
        PUY(1) = (PxL1 * PAY(1) + PyL1 * PUY(0)) / Rn(1, 1)

        '入射光線の場合の処理を追加
        If IncidentTelecen = 1 Then
            ' Unlike ParaClap, SCY1 is not zeroed when EntPupil is 0, so the chief ray keeps its
            ' current SCY1.
            SCY1 = SCY0
        End If
        PCY(0) = SCY0
        PCY(1) = SCY1
        PUCY(0) = (SCY1 - SCY0) / Th(0)
        PUCY(1) = (PxL1 * PCY(1) + PyL1 * PUCY(0)) / Rn(1, 1)
        PACY(0) = System.Math.Abs(PCY(0))
        PACY(1) = System.Math.Abs(PAY(1)) + System.Math.Abs(PCY(1))

        For i = 1 To Msurf - 1
            '面間隔行列
            Fd = Th(i)
            If i = Msurf - 1 Then
                Fd = Th(i) + Th(Msurf)
            End If
            Fe = 1
            '屈折行列
            Gd = Fd / Rn(i, 1)
            Ge = -(Rn(i + 1, 1) - Rn(i, 1)) * cv(i + 1)
            '
            Hx = Gd * Ge + 1
            Hy = Fe * HxL1 + Gd * PxL1
            Po = Fe * HyL1 + Gd * PyL1
            Px = Ge * HxL1 + Hx * PxL1
            Py = Ge * HyL1 + Hx * PyL1

            HxL1 = Hy
            HyL1 = Po
            PxL1 = Px
            PyL1 = Py
            '
            PAY(i + 1) = HxL1 * PAY(1) + HyL1 * PUY(0)
            PUY(i + 1) = (PxL1 * PAY(1) + PyL1 * PUY(0)) / Rn(i + 1, 1)
            PCY(i + 1) = HxL1 * PCY(1) + HyL1 * PUCY(0)
            PUCY(i + 1) = (PxL1 * PCY(1) + PyL1 * PUCY(0)) / Rn(i + 1, 1)
            PACY(i + 1) = System.Math.Abs(PAY(i + 1)) + System.Math.Abs(PCY(i + 1))
        Next i

    End Sub
    ''' <summary>
    ''' Resets the aperture, field, pupil and stop settings to defaults, deriving the object
    ''' distance and back distance from the current Th values.
    ''' </summary>
    Public Sub ParaClear()
        SysApertureSpec = 1 '開口の指定方法
        SysFieldSpec = 1 '視野の指定方法

        SAY0 = 1.0# '開口の指定
        SAY1 = 1.0#

        ImgNA = 0.0#  '像側開口数
        ObjNA = 0.0#  '物体側開口数
        FNBY = 0.0# 'FNO、NA等によるｾﾞﾛｶﾝ
        ' An object distance of at least 1e8 in magnitude selects field mode 1; anything smaller
        ' selects mode 2. The two tests are exact complements.
        If Math.Abs(Th(0)) >= 100000000.0# Then
            '無限遠
            SysFieldSpec = 1 '視野の指定方法
        End If
        If Math.Abs(Th(0)) < 100000000.0# Then
            '有限
            SysFieldSpec = 2 '視野の指定方法
        End If

        FANG = 0.00001    'THETA指定の場合の初期化距離。

        SCY0 = -1.0 '視野の指定
        SCY1 = 0.0#

        ImgHT = 0.0#  '最大像高
        SysMag = 0.0#
        SysObj = Th(0)
        ' SysBack is taken from the last real gap, Th(Msurf-1), not from Th(Msurf).
        SysBack = Th(Msurf - 1)
        SysFnp = 0.0#
        SysSnp = 0.0#
        SysEFL = 0.0#

        ASTOP = 1
        EntPupil = 0.0# '入射瞳径
        ExtPupil = 0.0# '射出瞳径
        ' Stop state 3 (free), with surface 1 as the stop, matching ASTOP.
        IASTOP(1) = 3
        IASTOP(2) = ASTOP

    End Sub
    ''' <summary>
    ''' Draws one ray as line segments on LensDrawG. It reads per-surface coordinates from
    ''' DataMemory (column 1 = height, column 3 = axial offset) and returns ErrorEnd=1 if an error
    ''' occurs.
    ''' </summary>
    Public Sub PlotSingleRay(ByRef ErrorEnd As Object)
        '近軸光線1本の描画
        Dim START As Short
        Dim AS1 As Double
        Dim SsZ As Double
        Dim SsZt As Double
        Dim D1X1F As Double
        Dim D1Y1F As Double
        Dim D1X2F As Double
        Dim D1Y2F As Double
        Dim DMDYF As Double
        Dim Sl_x, Sl_y As Double
        Dim STOP1 As Double
        Dim Sx1, Sy1, SsP As Double
        Dim iY2, iX2 As Short
        Dim DS As Double
        Dim surf As Short
        Dim STOP2, Sx2 As Double

        ' デバイスコンテキストからGraphisオブジェクトを取得
        Dim gr As System.Drawing.Graphics = LensDrawG.CreateGraphics()
        Dim MyFont As New System.Drawing.Font("MS 明朝", 10.0F, System.Drawing.FontStyle.Regular)
        Dim MyBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim StrSize As New System.Drawing.SizeF

        'Drawing用
        Dim D1X1, D1Y1, D1X2, D1Y2 As Single

        ' An error raised while drawing, such as a Short pixel coordinate going out of range,
        ' jumps to the handler below.
        On Error GoTo msgSysError

        ErrorEnd = 0

        'Drawing用系
        D1Y1F = as_yzero
        ' World-to-pixel mapping: x = as_xzero + (x - as_xdmin)*as_xsca and y = as_yzero - (y -
        ' as_ydmin)*as_ysca, so screen y grows downward.
        D1Y2F = as_yzero - (as_ydmax - as_ydmin) * as_ysca
        D1X1F = as_xzero
        D1X2F = as_xzero + (as_xdmax - as_xdmin) * as_xsca
        DMDYF = (D1Y1F + D1Y2F) * 0.5
        ' IERRAY(1) nonzero marks a trace failure at surface IERRAY(2). Nothing is drawn if that
        ' surface is at or before the start surface.
        If IERRAY(1) <> 0 And IERRAY(2) <= LenStaSurf Then GoTo PlotEnd

        ' When drawing starts at surface 1, an incoming segment is drawn first, ending at the
        ' first surface whose index differs from object space.
        If LenStaSurf = 1 Then
            '物体面から像面方向
            Sl_y = 0
            If DataMemory(LenStaSurf - 1, 12) <> 0 Then
                Sl_y = DataMemory(LenStaSurf - 1, 10) / DataMemory(LenStaSurf - 1, 12)
            End If
            Sl_x = DataMemory(LenStaSurf, 1) - (Sl_y * DataMemory(LenStaSurf, 3))
            ' The lead-in length LenBefore points backward, or forward when Th(0) is negative.
            STOP1 = -LenBefore
            If Th(LenStaSurf - 1) < 0 Then
                STOP1 = LenBefore
            End If

            Sx1 = (Sl_y * STOP1) + Sl_x 'y切片
            Sy1 = as_yzero - ((Sx1 - as_ydmin) * as_ysca) 'y点 y=ax+b  y0=ax1+b
            SsP = D1X1F + ((Thz(LenStaSurf - 1) + STOP1 - as_xdmin) * as_xsca) 'x点

            'レンズ描画
            DS = 0
            ' Skips over surfaces in the same medium as object space, adding their thicknesses to
            ' DS. If none differ, surf ends at LenEndSurf.
            For surf = LenStaSurf To LenEndSurf - 1
                If Rn(surf, 1) = Rn(LenStaSurf - 1, 1) Then
                    DS = DS + Th(surf)
                Else
                    Exit For
                End If
            Next

            ' Endpoint of the incoming segment, drawn straight to the first surface that refracts.
            iY2 = as_yzero - (DataMemory(surf, 1) - as_ydmin) * as_ysca
            iX2 = D1X1F + (DS + DataMemory(surf, 3) - as_xdmin) * as_xsca
            D1X1 = SsP
            D1Y1 = Sy1
            D1X2 = iX2
            D1Y2 = iY2
            gr.DrawLine(System.Drawing.Pens.Black, D1X1, D1Y1, D1X2, D1Y2)
        Else
            surf = LenStaSurf
            DS = 0
        End If

        ' Draws one segment per surface pair from surf to LenEndSurf, using CalcTTL for the axial
        ' position of each surface.
        If surf < LenEndSurf Then
            For START = surf To LenEndSurf - 1
                ' Stops before drawing into the surface where the trace failed.
                If IERRAY(1) <> 0 And START + 1 >= IERRAY(2) Then
                    GoTo PlotEnd
                End If

                Call CalcTTL(AS1, LenStaSurf, START)
                SsP = D1X1F + (AS1 - as_xdmin) * as_xsca
                Sy1 = DMDYF
                '次の座標に移行
                Call CalcTTL(SsZ, LenStaSurf, START + 1)
                SsZt = D1X1F + (SsZ - as_xdmin) * as_xsca

                Sy1 = as_yzero - ((DataMemory(START, 1) - as_ydmin) * as_ysca)
                SsP = SsP + DataMemory(START, 3) * as_xsca

                iY2 = as_yzero - ((DataMemory(START + 1, 1) - as_ydmin) * as_ysca)
                iX2 = SsZt + DataMemory(START + 1, 3) * as_xsca
                D1X1 = SsP
                D1Y1 = Sy1
                D1X2 = iX2
                D1Y2 = iY2
                gr.DrawLine(System.Drawing.Pens.Black, D1X1, D1Y1, D1X2, D1Y2)
            Next
        Else
            ' No inner segments are drawn here; this branch only computes SsZt, which the final
            ' extension needs.
            Call CalcTTL(AS1, LenStaSurf, START)
            SsP = D1X1F + (DS + AS1 - as_xdmin) * as_xsca
            Sy1 = DMDYF
            Call CalcTTL(SsZ, LenStaSurf, START + 1)
            SsZt = D1X1F + (DS + SsZ - as_xdmin) * as_xsca
        End If

        ' The extension is skipped when the failure lies at or just after the last drawn surface.
        If IERRAY(1) <> 0 And IERRAY(2) <= LenEndSurf + 1 Then
            GoTo PlotEnd
        End If

        '最終面から像面方向への延長線
        Sl_y = 0
        ' The slope is the ratio of DataMemory columns 10 and 12, taken as 0 when column 12 is 0.
        If DataMemory(LenEndSurf, 12) <> 0 Then
            Sl_y = DataMemory(LenEndSurf, 10) / DataMemory(LenEndSurf, 12)
        End If
        Sl_x = DataMemory(LenEndSurf, 1) - (Sl_y * DataMemory(LenEndSurf, 3))
        ' The extension length follows the sign of Th(LenEndSurf), so it is drawn in the direction
        ' of travel.
        STOP2 = LenAfter
        If Th(LenEndSurf) < 0 Then
            STOP2 = -STOP2
        End If
        Sx2 = (Sl_y * STOP2) + Sl_x

        Sy1 = as_yzero - ((DataMemory(LenEndSurf, 1) - as_ydmin) * as_ysca)
        SsP = SsZt + DataMemory(LenEndSurf, 3) * as_xsca
        iY2 = as_yzero - ((Sx2 - as_ydmin) * as_ysca)
        iX2 = D1X1F + ((Thz(LenEndSurf) + STOP2 - as_xdmin) * as_xsca)
        D1X1 = SsP
        D1Y1 = Sy1
        D1X2 = iX2
        D1Y2 = iY2
        gr.DrawLine(System.Drawing.Pens.Black, D1X1, D1Y1, D1X2, D1Y2)
' Both the normal path and the error path dispose the graphics, font and brush.
PlotEnd:
        gr.Dispose()
        MyFont.Dispose()
        MyBrush.Dispose()
        Exit Sub

    msgSysError:

        ErrorEnd = 1
        ' Error 6 is the Visual Basic overflow error, reported as a drawing area too large. Any
        ' other error shows its error number in the selected language.
        If Err.Number = 6 Then
            If Language = "ENG" Then
                MsgBox("Plot Overflow.(Drawn area too large）(PlotSingleRay)", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("オーバーフロー(描画範囲が大き過ぎる）(PlotSingleRay)", MsgBoxStyle.OkOnly, AppName)
            End If
        Else
            If Language = "ENG" Then
                MsgBox("Unexpected Error#" & Err.Number & "(PlotSingleRay)", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("エラーコード=" & Err.Number & "(PlotSingleRay)", MsgBoxStyle.OkOnly, AppName)
            End If
        End If
        gr.Dispose()
        MyFont.Dispose()
        MyBrush.Dispose()

    End Sub

End Module
