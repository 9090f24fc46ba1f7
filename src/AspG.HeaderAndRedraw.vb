' Draws a text header of lens and ray data onto the AspP picture box bitmap, and refreshes this
' form's plot layers when it is activated. AddPlotForLensOption1 writes lines top-down on
' AspP.Image. Each line's y offset grows by the height of the line measured just before it, and
' the text is built from DEFINI, the ray, focus and wavelength globals and the Language setting.
' AspgActivateU sets the window title and control visibility, optionally adds a user function's
' values into Ydata, and then calls the base, data and fit plot routines selected by AspD3data and
' AspPlotFlag.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing.Drawing2D
Partial Friend Class AspG
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds each header string in English or Japanese and draws it onto AspP.Image, then disposes
    ''' its drawing objects and invalidates AspP so the bitmap is repainted.
    ''' </summary>
    Public Sub AddPlotForLensOption1(ByRef ObjX As Control)
        Dim MaxHeight As Double
        Dim [CstR] As Double
        Dim hi As Double

        ' An existing image is reused, so the header is drawn over whatever is already on the
        ' bitmap. A new bitmap takes the current client size.
        If AspP.Image Is Nothing Then
            AspP.Image = New Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
        End If
        Dim g1 As Graphics = Graphics.FromImage(AspP.Image)
        Dim f As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim br1 As New SolidBrush(Color.Black) '文字色

        Dim sz As SizeF = Nothing
        Dim w As Double
        Dim h As Double
        Dim s1, s2 As String
        Dim ixb As Double
        Dim ix, ix2 As Single
        Dim k As Integer


        '見出し１行
        s1 = Mid(DEFINI.LensHeadder, 1, 60)
        sz = g1.MeasureString(s1, f)
        w = sz.Width
        h = sz.Height
        ' Both margins are a tenth of the first line's height. After this, only ix2 advances, by
        ' one measured line height per drawn line.
        ix = h * 0.1
        ix2 = h * 0.1
        g1.DrawString(s1, f, Brushes.Black, ix, ix2)

        '比率実数
        [CstR] = DEFINI.RayObjYV
        ' Values of 1000 or more, or of 0.001 or less in magnitude, use scientific notation, and
        ' zero stays fixed. For example, 0.0005 gives "5.000E-04", exactly 0.001 gives
        ' "1.000E-03", and 0.5 gives "0.500".
        If [CstR] = 0 Then
            s1 = VB6.Format([CstR], "0.000")
        Else
            If System.Math.Abs([CstR]) >= 1000 Or System.Math.Abs([CstR]) <= 0.001 Then
                s1 = VB6.Format([CstR], "0.000E+00")
            Else
                s1 = VB6.Format([CstR], "0.000")
            End If
        End If

        '半画角と物体高
        If RayAiming = 1 And System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08 Then
            If Language = "ENG" Then
                s1 = "Frac Field=" & s1 & "(" & VB6.Format(FANG * [CstR], "0.000") & " deg)"
            Else
                s1 = "半画角比率＝" & s1 & "(" & VB6.Format(FANG * [CstR], "0.000") & "度)"
            End If
        Else
            ' For a finite object, the height is SCY0 scaled by the ray's object ratio. For an
            ' object at infinity, the next lines replace it with an angle instead.
            hi = SCY0 * DEFINI.RayObjYV
            If System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08 Then
                ' The angle comes from scaling the tangent, not the angle itself, and is converted
                ' back to degrees. For FANG 20 and ratio 0.5, tan 20° ≈ 0.364, half of that is
                ' 0.182, and atan gives about 10.31°.
                hi = System.Math.Atan(DEFINI.RayObjYV * System.Math.Tan(FANG / 180.0 * Pi))
                hi = hi * 180 / Pi
            End If
            If hi = 0 Then
                s2 = VB6.Format(hi, "0.000")
            ElseIf System.Math.Abs(hi) >= 1.0E+03 Or System.Math.Abs(hi) <= 0.001 Then
                s2 = VB6.Format(hi, "0.000E+00")
            Else
                s2 = VB6.Format(hi, "0.000")
            End If
            ' The unit suffix follows the same 1E+08 test: mm for a finite object, degrees for one
            ' at infinity.
            If System.Math.Abs(DEFINI.Th(0)) < 1.0E+08 Then
                If Language = "ENG" Then
                    s1 = "Frac Field=" & s1 & "(" & s2 & "mm)"
                Else
                    s1 = "物体高比率＝" & s1 & "(" & s2 & "mm)"
                End If
            Else
                If Language = "ENG" Then
                    s1 = "Frac Field=" & s1 & "(" & s2 & "deg)"
                Else
                    s1 = "物体高比率＝" & s1 & "(" & s2 & "度)"
                End If
            End If
        End If

        '見出し2行目
        sz = g1.MeasureString(s1, f)
        w = sz.Width
        h = sz.Height
        ix = h * 0.1
        ix2 = ix2 + h
        g1.DrawString(s1, f, Brushes.Black, ix, ix2)

        'ChiefMemory
        ixb = DEFINI.ChiefMemory(1)
        ' ChiefMemory(1) is formatted with the same zero, fixed and scientific rule as the field
        ' ratio above.
        If ixb = 0 Then
            s2 = VB6.Format(ixb, "0.000")
        ElseIf System.Math.Abs(ixb) >= 1.0E+03 Or System.Math.Abs(ixb) <= 0.001 Then
            s2 = VB6.Format(ixb, "0.000E+00")
        Else
            s2 = VB6.Format(ixb, "0.000")
        End If
        If Language = "ENG" Then
            s1 = "Chief ray img height=" & s2
        Else
            s1 = "主光線像高＝" & s2
        End If
        sz = g1.MeasureString(s1, f)
        w = sz.Width
        h = sz.Height
        ix = h * 0.1
        ix2 = ix2 + h
        g1.DrawString(s1, f, Brushes.Black, ix, ix2)

        ' The reference sphere note appears only for RayInterFace 3, 5 or 51, and only when
        ' DevelopMode or DispRefSPH is 1. IRefSphereImgPos 2 prints INF, and any other value
        ' prints the magnitude of SphereImR. For any other RayInterFace value, s1 still holds the
        ' chief-ray text when it is drawn below.
        If RayInterFace = 5 Or RayInterFace = 51 Then
            If DevelopMode = 1 Or DispRefSPH = 1 Then
                If IRefSphereImgPos = 2 Then
                    If Language = "ENG" Then
                        s1 = " (Ref Sphere Rad = INF)"
                    Else
                        s1 = " (像側参照球面R = INF)"
                    End If
                Else
                    ixb = System.Math.Abs(SphereImR)
                    If Language = "ENG" Then
                        s1 = " (Ref Sphere Rad = " & VB6.Format(ixb, "0.000E+00") & ")"
                    Else
                        s1 = " (像側参照球面R = " & VB6.Format(ixb, "0.000E+00") & ")"
                    End If
                End If
            Else
                s1 = "  "
            End If
        ElseIf RayInterFace = 3 Then
            If DevelopMode = 1 Or DispRefSPH = 1 Then
                If IRefSphereImgPos = 2 Then
                    If Language = "ENG" Then
                        s1 = " (Ref Sphere Rad = INF)"
                    Else
                        s1 = " (像側参照球面R = INF)"
                    End If
                Else
                    ixb = System.Math.Abs(SphereImR)
                    If Language = "ENG" Then
                        s1 = " (Ref Sphere Rad = " & VB6.Format(ixb, "0.000E+00") & ")"
                    Else
                        s1 = " (像側参照球面R = " & VB6.Format(ixb, "0.000E+00") & ")"
                    End If
                End If
            Else
                s1 = "  "
            End If
        End If
        sz = g1.MeasureString(s1, f)
        w = sz.Width
        h = sz.Height
        ix = h * 0.1
        ix2 = ix2 + h
        g1.DrawString(s1, f, Brushes.Black, ix, ix2)

        ' The wavelength line is added only for RayInterFace 3. It reuses h from the previous
        ' measurement instead of measuring this string.
        If RayInterFace = 3 Then
            If Language = "ENG" Then
                s1 = "Wavelength="
            Else
                s1 = "波長＝"
            End If
            s2 = VB6.Format(WaveLen(SPDwaveNbr), "0.00000") & "m^-6"
            s1 = s1 & s2
            ix = h * 0.1
            ix2 = ix2 + h
            g1.DrawString(s1, f, Brushes.Black, ix, ix2)
        End If

        'デフォーカス量
        If DevelopMode = 1 Or DispBfPos = 1 Then
            If Language = "ENG" Then
                s2 = "Image Pos="
            Else
                s2 = "基準像面位置="
            End If
            ' When the last thickness is negative, no "+" is inserted, because the formatted
            ' number already carries its minus sign. For example, surfaces 4 and 5 with 10 and
            ' -0.2 give "TH(4)+TH(5)=10.000-0.200".
            If DEFINI.Th(DEFINI.Msurf) >= 0.0 Then
                s2 = s2 & "TH(" & DEFINI.Msurf - 1 & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & "+" & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000")
            Else
                s2 = s2 & "TH(" & DEFINI.Msurf - 1 & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000")
            End If
        Else : s2 = ""
        End If

        ' DefocusZ is formatted with the same magnitude thresholds as the field ratio, so 2500
        ' gives "2.500E+03".
        [CstR] = DefocusZ
        If [CstR] = 0 Then
            s1 = VB6.Format([CstR], "0.000")
        Else
            If System.Math.Abs([CstR]) >= 1000 Or System.Math.Abs([CstR]) <= 0.001 Then
                s1 = VB6.Format([CstR], "0.000E+00")
            Else
                s1 = VB6.Format([CstR], "0.000")
            End If
        End If


        ' RayInterFace 3 puts the focus shift on its own line after the image position, and 5 or
        ' 51 put it on the same line. For other values, s1 is just the formatted defocus number.
        If Language = "ENG" Then
            If RayInterFace = 3 Then
                s1 = s2 & vbCrLf & "Focus Shift=" & s1
            ElseIf RayInterFace = 5 Or RayInterFace = 51 Then
                s1 = s2 & "  Focus Shift=" & s1
            End If
        Else
            If RayInterFace = 3 Then
                s1 = s2 & vbCrLf & "デフォーカス量=" & s1
            ElseIf RayInterFace = 5 Or RayInterFace = 51 Then
                s1 = s2 & "  デフォーカス量=" & s1
            End If
        End If
        ix = h * 0.1
        ix2 = ix2 + h
        g1.DrawString(s1, f, Brushes.Black, ix, ix2)


        ' For RayInterFace 5 or 51, a two-row table is drawn: one row of wavelengths and one of
        ' weights, one tab-separated column per index from iwStart to iwEnd.
        If RayInterFace = 5 Or RayInterFace = 51 Then
            If Language = "ENG" Then
                s1 = "WVL(m^-6) "
            Else
                s1 = "波長(μm) "
            End If
            For k = iwStart To iwEnd
                ' Each value is right-aligned in ten characters with five decimals, so 0.58756
                ' becomes "   0.58756" and the columns line up.
                s2 = String.Format("{0,10:0.00000}", WaveLen(k))
                s1 = s1 & vbTab & VB.RSet(s2, 10)
            Next
            s1 = s1 & vbCrLf

            If Language = "ENG" Then
                s1 = s1 & "  Weight  "
            Else
                s1 = s1 & "波長荷重  "
            End If
            For k = iwStart To iwEnd
                s2 = String.Format("{0,10:0.00000}", WaveWgt(k))
                s1 = s1 & vbTab & VB.RSet(s2, 10)
            Next
            s1 = s1 & vbCrLf

            ix = h * 0.1
            ix2 = ix2 + h
            ' The table is clipped to an 800-pixel-wide rectangle two line heights tall. It uses
            ' the form's font rather than f.
            Dim rct2 As New Rectangle(ix, ix2, 800, h * 2)
            Dim sf0 As New StringFormat()
            Dim scb As New SolidBrush(Color.FromArgb(255, 0, 0, 255))
            'タブ定義
            Dim tabStops(5) As Single
            'タブ位置指定
            tabStops(0) = k
            ' With a first offset of 0, StringFormat.SetTabStops treats each array entry as the
            ' distance from the previous stop.
            tabStops(1) = 12
            tabStops(2) = 10
            tabStops(3) = 10
            tabStops(4) = 10
            tabStops(5) = 10
            sf0.SetTabStops(0, tabStops)
            'タブ文字を含む文字を描画
            g1.DrawString(s1, Me.Font, Brushes.Black, rct2, sf0)
            sf0.Dispose()
            scb.Dispose()

            'PSF ｸﾞﾘｯﾄﾞ情報表示
            If (DiffNote <> 0 Or DevelopMode <> 0) And RayInterFace = 51 Then
                ' PatchHalfInt is a half width, so the displayed size is doubled. For example,
                ' 0.05 prints as "0.1" in G3 format.
                hi = PatchHalfInt * 2.0#
                MnuDirect = 1   '未定義画像生成に進む（Draw.vb)
                If Language = "ENG" Then
                    ' DiffNote 0 reports only the aperture grid. DiffNote 1 reports the FFT grids
                    ' when FftDirectFlag is 0, and the direct-integration image grid when it is 1.
                    If DiffNote = 0 Then
                        s1 = "PSF Aerture Grid:" & NpupilDev
                        s1 = s1 & " Image size:" & hi.ToString("G3")
                    ElseIf DiffNote = 1 And FftDirectFlag = 0 Then
                        s1 = "PSF(FFT) Aerture Grid:" & NpupilDev & " FFT Grid:" & NfftGrid & " Image Grid:" & NimgGrid
                        s1 = s1 & " Image size:" & hi.ToString("G3")
                    ElseIf DiffNote = 1 And FftDirectFlag = 1 Then
                        s1 = "PSF(Direct) Aerture Grid:" & NpupilDev & " Image Grid:" & NimgGrid
                        s1 = s1 & " Image spread size:" & hi.ToString("G3")
                    End If
                Else
                    If DiffNote = 0 Then
                        s1 = "PSF 開口グリッド:" & NpupilDev
                        s1 = s1 & " 点像分布サイズ:" & hi.ToString("G3")
                    ElseIf DiffNote = 1 And FftDirectFlag = 0 Then
                        s1 = "PSF(FFT) 開口グリッド:" & NpupilDev & " FFTグリッド:" & NfftGrid & " 点像グリッド:" & NimgGrid
                        s1 = s1 & " 点像分布サイズ:" & hi.ToString("G3")
                    Else
                        DiffNote = 1 And FftDirectFlag = 1
                        s1 = "PSF(直接積分) 開口グリッド:" & NpupilDev & " 点像グリッド:" & NimgGrid
                        s1 = s1 & " 点像分布サイズ:" & hi.ToString("G3")
                    End If
                End If
                ix = h * 0.5
                ix2 = AspP.Height - h * 1.5
                g1.DrawString(s1, Me.Font, Brushes.Black, ix, ix2)
            End If
        End If


        ' f, br1 and g1 are created in this method and released here. Invalidate then makes AspP
        ' repaint with the updated bitmap.
        f.Dispose()
        br1.Dispose()
        g1.Dispose()

        AspP.Invalidate()
    End Sub
    ''' <summary>
    ''' Sets the title and control visibility for the current calling mode. It then redraws the plot
    ''' layers, choosing them by AspD3data, AspD3func, AspSplineMode and AspPlotFlag.
    ''' </summary>
    Private Sub AspgActivateU()

        Dim s As Double
        Dim x, y As Double
        Dim Yv As Double
        Dim ix1 As Short
        Dim ErrNo As Short
        Dim ix As Short
        Dim xvv(DEFINI.NOBS) As Double
        Dim xff(DEFINI.NOBS) As Double

        ' AspgControlOption 2 and 4 take the title from DEFINI.Asp_Title. Any other value uses a
        ' fixed title chosen by AspSplineMode.
        If AspgControlOption = 2 Then   'AspFit Call
            DEFINI.Asp_Title = DEFINI.Asp_Title
            Me.Text = DEFINI.Asp_Title
        ElseIf AspgControlOption = 4 Then 'AspFit2 Call
            DEFINI.Asp_Title = DEFINI.Asp_Title
            Me.Text = DEFINI.Asp_Title
        Else   'AspPN Call
            If AspSplineMode = 0 Then
                Me.Text = "関数近似"
            ElseIf AspSplineMode = 1 Then
                Me.Text = "スプライン補間"
            End If
        End If

        ' AspD3data 1 hides the 3D plot control, the zoom menu and the move menu, and shows
        ' Zahyo(0) only for function fitting. AspD3data 2 shows the zoom and move menus, and
        ' enables D3plotControl only once AspPlotFlag is 1 or more.
        If AspD3data = 1 Then
            If AspSplineMode = 0 Then
                Zahyo(0).Visible = True
            ElseIf AspSplineMode = 1 Then
                Zahyo(0).Visible = False
            End If
            D3plotControl.Visible = False
            MnuZoom(0).Visible = False
            MnuMove.Visible = False
        ElseIf AspD3data = 2 Then
            Zahyo(0).Visible = False
            If AspPlotFlag >= 1 Then
                D3plotControl.Visible = True
                D3plotControl.Enabled = True
            Else
                D3plotControl.Visible = False
                D3plotControl.Enabled = False
            End If
            MnuZoom(0).Visible = True
            MnuMove.Visible = True
        End If
        ' Plots are redrawn only when AspPNswitch is 0. Otherwise only the title and visibility
        ' are changed before TopMost is set.
        If AspPNswitch = 0 Then

            If AspD3func = 1 And AspD3data = 1 Then 'CheckDataFunc
                AspP.Visible = True 'CheckOpenPict

                If AspPlotFlag = 0 Then '表示ただ１度目
                    ' On the first display in spline mode with a function entered, the function is
                    ' evaluated at each point from AspStepSV to AspStepEV. Its value is stored in
                    ' YFdata and added to Ydata.
                    If AspSplineMode = 1 And AspD3data = 1 And AspFit2.FxBox.Text <> "" Then  'スプライン補間　＋　関数あり　（2Dplot）
                        ix = 0
                        For s = AspStepSV To AspStepEV
                            xvv(s) = Ydata(s)
                            xff(s) = YFdata(s)
                            ' When DataFuncRenewed is 2, the function values added earlier are
                            ' first removed so they are not counted twice. For example, Ydata 1.2
                            ' with old YFdata 0.2 drops to 1.0, and a new value of 0.3 gives 1.3.
                            If DataFuncRenewed = 2 Then Ydata(s) = Ydata(s) - YFdata(s)
                            x = Xdata(s)
                            y = 0
                            ix1 = 1
                            Yv = rpn_calc(x, y, ix1)
                            If Rpol_Error <> 0 Then
                                ix = ix + 1
                                ' The failure message is shown only on the first failing point in
                                ' this pass, while ix keeps counting all failures.
                                If ix = 1 Then MsgBox("関数値を計算できない座標(領域)に0値をセットしました。", 0.0#, AppName)
                            End If
                            YFdata(s) = Yv
                            Ydata(s) = Ydata(s) + Yv
                        Next
                    ElseIf AspSplineMode = 1 And AspD3data = 1 And AspFit2.FxBox.Text = "" Then  'スプライン補間　＋　関数なし　（2Dplot）
                        For s = 1 To DEFINI.NOBS
                            YFdata(s) = 0
                        Next s
                    End If
                    ' Resetting to 0 after the loop marks that Ydata now holds the function
                    ' values. This matches the subtraction test above.
                    DataFuncRenewed = 0 'データ配列に関数値を反映済み(DataFuncRenewed = 2)の場合、Ydataに反映済みの関数値を
                    Call PlotBase()
                    Call PlotInpData()
                ElseIf AspPlotFlag = 1 Then 'チェックボックス（すべて）にチェックを入れていない場合
                    Call PlotBase()
                    Call PlotInpData()
                    Call PlotIniKei()
                ElseIf AspPlotFlag = 2 Then
                    Call PlotBase()
                    Call PlotInpData()
                    Call PlotIniKei()
                    Call PlotSolKei()
                ElseIf AspPlotFlag = 3 Then
                    Call PlotBase()
                    Call PlotInpData()
                    Call SplineD2plot()
                End If
            ElseIf AspD3func <> 1 And AspD3data = 1 Then 'CheckDataFunc
                AspP.Visible = True 'CheckOpenPict
                If AspPlotFlag = 0 Then '表示ただ１度目
                    Call PlotBase()
                    Call PlotInpData()
                ElseIf AspPlotFlag = 3 Then
                    Call PlotBase()
                    Call PlotInpData()
                    Call SplineD2plot()
                End If
            ElseIf AspD3func <> 1 And AspD3data = 2 Then
                AspP.Visible = True 'CheckOpenPict
                If AspPlotFlag = 0 Then '表示ただ１度目
                    ' The 3D branch evaluates the function at Xdata and Xdatb for all NOBS points,
                    ' with the same subtract-then-add step. Failures are counted but no message is
                    ' shown.
                    If AspSplineMode = 1 And AspD3data = 2 And AspFit2.FxBox.Text <> "" Then  'スプライン補間　＋　関数あり　（2Dplot）
                        ix = 0
                        For s = 1 To DEFINI.NOBS   '関数を考慮しない（元の）Y値を保管
                            xvv(s) = Ydata(s)
                            xff(s) = YFdata(s)
                            If DataFuncRenewed = 2 Then Ydata(s) = Ydata(s) - YFdata(s)  '補正済み関数値が残っている場合、元のデータから差し引き、元データに他なる
                            x = Xdata(s)
                            y = Xdatb(s)
                            ix1 = 1
                            Yv = rpn_calc(x, y, ix1)
                            If Rpol_Error <> 0 Then ix = ix + 1
                            YFdata(s) = Yv
                            Ydata(s) = Ydata(s) + Yv
                        Next
                    ElseIf AspSplineMode = 1 And AspD3data = 2 And AspFit2.FxBox.Text = "" Then  'スプライン補間　＋　関数なし　（2Dplot）
                        For s = 1 To NOBS
                            YFdata(s) = 0
                        Next s
                    End If

                    DataFuncRenewed = 0 'データ配列に関数値を反映済み(DataFuncRenewed = 2)の場合、Ydataに反映済みの関数値を
                    ' The data are checked, or the spline grid is built, before plotting. A
                    ' non-zero error code leaves the method without drawing and without setting
                    ' TopMost.
                    If AspSplineMode = 0 Then
                        ErrNo = D3DataCheck(NOBS)
                        If ErrNo <> 0 Then Exit Sub
                    ElseIf AspSplineMode = 1 Then
                        ErrNo = CreateSplineD3Data()
                        If ErrNo <> 0 Then Exit Sub
                    End If
                    Call PlotBase2()
                    Call PlotInpData2(2, xAlpha, yBeta)
                ElseIf AspPlotFlag = 1 Then 'チェックボックス（すべて）にチェックを入れていない場合
                    Call PlotBase2()
                    ' DatALPotFlag picks argument 2 or 1 for PlotInpData2, and the fit surface is
                    ' then drawn on top. AspPlotFlag 1 and 2 pass their own value to Plot3DFP.
                    If DatALPotFlag = 1 Then  'チェックボックス（実測）にチェックを入れている場合
                        Call PlotInpData2(2, xAlpha, yBeta)
                    ElseIf DatALPotFlag = 0 Then
                        Call PlotInpData2(1, xAlpha, yBeta)
                    End If
                    Call Plot3DFP(1, D3ColorFlag, D3ColorThickM, D3ColorThickN, MwireV, NwireV, xAlpha, yBeta)
                ElseIf AspPlotFlag = 2 Then
                    Call PlotBase2()
                    If DatALPotFlag = 1 Then  'チェックボックス（実測）にチェックを入れている場合
                        Call PlotInpData2(2, xAlpha, yBeta)
                    ElseIf DatALPotFlag = 0 Then
                        Call PlotInpData2(1, xAlpha, yBeta)
                    End If
                    Call Plot3DFP(2, D3ColorFlag, D3ColorThickM, D3ColorThickN, MwireV, NwireV, xAlpha, yBeta)
                ElseIf AspPlotFlag = 4 Then
                    Call PlotBase2()
                    If DatALPotFlag = 1 Then  'チェックボックス（実測）にチェックを入れている場合
                        Call PlotInpData2(2, xAlpha, yBeta)
                    ElseIf DatALPotFlag = 0 Then
                        Call PlotInpData2(1, xAlpha, yBeta)
                    End If
                    ' AspPlotFlag 4 first builds the spline grid at the MwireV by NwireV wire
                    ' counts, which Plot3DFP2 then draws.
                    Call CreateGridSpline(MwireV, NwireV)
                    Call Plot3DFP2(4, D3ColorFlag, D3ColorThickM, D3ColorThickN, MwireV, NwireV, xAlpha, yBeta)
                End If
            ElseIf AspD3func <> 2 And AspD3data = 2 Then
                AspP.Visible = True 'CheckOpenPict
                If AspPlotFlag = 0 Then '表示ただ１度目
                    Call PlotBase2()
                    Call PlotInpData2(2, xAlpha, yBeta)
                End If
            End If
        End If

        ' The form is kept above other windows after every path that does not exit early.
        Me.TopMost = True

    End Sub
End Class
