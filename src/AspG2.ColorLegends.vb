' Paints a vertical 49-band colour or grey-scale legend onto the AspP picture's image, and maps a
' numeric value to the matching RGB colour. ColorHanrei and GreyHanrei draw the bands bottom-up
' near AspP's right edge and label the bottom and top with DEFINI.as_ydmin and DEFINI.as_ydmax.
' ColorSelect and GreySelect split a min-max range into six equal segments that match the six band
' groups of the legends, so a value coloured by a Select routine matches the legend band at the
' same relative height. The drawing routines read shared settings from DEFINI and ComAnalysis
' (language, AspgControlOption, wavelength table), draw straight into AspP.Image, then invalidate
' AspP so it repaints.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports CheckDrive
Partial Friend Class AspG2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the colour legend as nine purple-to-blue bands followed by five groups of eight, 49 in
    ''' all, stacked upwards from 95% of AspP's height. Right-aligned max and min labels are then
    ''' drawn to the left of the bar. The band colours sample, in steps of 16 out of 128, the same
    ''' six gradients that ColorSelect interpolates.
    ''' </summary>
    Private Sub ColorHanrei()
        '----------------------------------------------------------------------
        '		機能：カラー凡例の描画
        ' 		返値：なし
        '----------------------------------------------------------------------
        Dim PX_a As Double
        Dim PY_a As Double
        Dim PY_be As Double
        Dim PWX As Double
        Dim PHY As Integer
        Dim PHY_T As Double
        Dim PX_T As Single
        Dim PY_T As Single
        Dim PWX_STEP As Integer
        Dim strPV As String
        Dim strTEMP As String
        Dim iDIV As Short
        Dim PV_WL As Double

        Dim GrTMP As System.Drawing.Graphics

        ' Drawing goes into AspP.Image so it persists. The first time, a blank bitmap the size of
        ' the client area is created so Graphics.FromImage has a target.
        If AspP.Image Is Nothing Then
            AspP.Image = New Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
        End If

        ' This Graphics object and the font and brush below are disposed at the end of the
        ' routine, so any early exit placed before then would have to dispose them as well.
        GrTMP = System.Drawing.Graphics.FromImage(AspP.Image)

        Dim PIC_Font As New System.Drawing.Font("ＭＳ 明朝", 9, System.Drawing.FontStyle.Regular)
        Dim PIC_ForeBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        '------------------------
        ' カラーパレットの座標
        '------------------------
        Dim PIC_size As New System.Drawing.SizeF

        PX_a = AspP.Width * 0.93 ' カラーパレットの左上X座標
        PY_a = AspP.Height * 0.95 ' カラーパレットの左上Y座標
        ' Despite its name, PY_be is an X coordinate: the bar's right edge. The bar therefore
        ' spans 93% to 95% of AspP's width, e.g. 744 to 760 for a width of 800.
        PY_be = AspP.Width * 0.95
        ' CInt rounds each band to whole pixels, so the 49 bands cover 49*PHY rather than exactly
        ' 67% of the height. For a height of 500, 0.67*500/48 = 6.98 rounds to 7, and the bar runs
        ' from y=475 up to y=132.
        PHY = CInt(AspP.Height * 0.67 / 48) ' カラーバーの高さ/48色
        PWX_STEP = CInt(PY_be - PX_a) ' カラーバーの幅

        ' PY_a is moved up before each fill, so each rectangle's top edge is the new PY_a and the
        ' first band sits just above 95% of the height. Each later loop continues from where the
        ' previous one stopped. This first group has nine bands (N=0..8) and the others eight,
        ' giving 49.
        For iDIV = 0 To 8
            PY_a = PY_a - PHY
            '---------------------------------------------------------------------------
            ' (R,G,B)=(128-16N,      0,127+16N),  N=0--8
            '---------------------------------------------------------------------------
            Dim PICBr1 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 128 - 16 * iDIV, 0, 127 + 16 * iDIV))
            GrTMP.FillRectangle(PICBr1, CSng(PX_a), CSng(PY_a), CSng(PWX_STEP), CSng(PHY))

            PICBr1.Dispose()
        Next iDIV

        For iDIV = 1 To 8
            PY_a = PY_a - PHY
            '---------------------------------------------------------------------------
            ' (R,G,B)=(      0,  0+16N,    255),  N=1--8
            '---------------------------------------------------------------------------
            Dim PICBr2 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 0, 0 + 16 * iDIV, 255))
            GrTMP.FillRectangle(PICBr2, CSng(PX_a), CSng(PY_a), CSng(PWX_STEP), CSng(PHY))

            PICBr2.Dispose()
        Next iDIV

        For iDIV = 1 To 8
            PY_a = PY_a - PHY
            '---------------------------------------------------------------------------
            ' (R,G,B)=(      0,127+16N,255-16N),  N=1--8
            '---------------------------------------------------------------------------
            Dim PICBr3 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 0, 127 + 16 * iDIV, 255 - 16 * iDIV))
            GrTMP.FillRectangle(PICBr3, CSng(PX_a), CSng(PY_a), CSng(PWX_STEP), CSng(PHY))

            PICBr3.Dispose()
        Next iDIV

        For iDIV = 1 To 8
            PY_a = PY_a - PHY
            '---------------------------------------------------------------------------
            ' (R,G,B)=(127+16N,    255,      0),  N=1--8
            '---------------------------------------------------------------------------
            Dim PICBr4 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 127 + 16 * iDIV, 255, 0))
            GrTMP.FillRectangle(PICBr4, CSng(PX_a), CSng(PY_a), CSng(PWX_STEP), CSng(PHY))

            PICBr4.Dispose()
        Next iDIV

        For iDIV = 1 To 8
            PY_a = PY_a - PHY
            '---------------------------------------------------------------------------
            ' (R,G,B)=(    255,255-16N,      0),  N=1--8
            '---------------------------------------------------------------------------
            Dim PICBr5 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 255, 255 - 16 * iDIV, 0))
            GrTMP.FillRectangle(PICBr5, CSng(PX_a), CSng(PY_a), CSng(PWX_STEP), CSng(PHY))

            PICBr5.Dispose()
        Next iDIV

        ' The last group fades from (239,0,0) to (127,0,0), ending next to the (128,0,0) that
        ' ColorSelect returns for values past the range.
        For iDIV = 1 To 8
            PY_a = PY_a - PHY
            '---------------------------------------------------------------------------
            ' (R,G,B)=(255-16N,      0,      0),  N=1--8
            '---------------------------------------------------------------------------
            Dim PICBr6 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 255 - 16 * iDIV, 0, 0))
            GrTMP.FillRectangle(PICBr6, CSng(PX_a), CSng(PY_a), CSng(PWX_STEP), CSng(PHY))

            PICBr6.Dispose()
        Next iDIV

        '------------------------
        ' カラーパレットの最大・最小表示
        '------------------------
        strPV = VB6.Format(DEFINI.as_ydmax, "0.000E+00")
        ' Formatting the already formatted number with nine @ placeholders pads it on the left
        ' with spaces, so labels of different lengths stay right-aligned.
        strPV = VB6.Format(strPV, "@@@@@@@@@")

        ' Only the non-English layout appends the ▲ marker; the ENG branch leaves the text
        ' unchanged.
        If ComAnalysis.Language = "ENG" Then
            strPV = strPV
        Else
            strPV = strPV & "▲"
        End If

        ' The text is measured so that its right edge can be placed at the bar's left edge (93% of
        ' the width), less a gap of 10% of the text height.
        PIC_size = GrTMP.MeasureString(strPV, PIC_Font)
        PWX = PIC_size.Width
        PHY_T = PIC_size.Height
        PX_T = AspP.Width * 0.93 - PWX - PHY_T * 0.1
        ' The max label's top is fixed at 28% of the height. This is close to the bar's top, which
        ' sits near 26.6% of the height (0.95 - 49*0.67/48) when PHY is not rounded.
        PY_T = AspP.Height * 0.26 + AspP.Height * 0.02

        GrTMP.DrawString(strPV, PIC_Font, System.Drawing.Brushes.Black, PX_T, PY_T)

        ' With AspgControlOption 2, a second line under the max label shows the same value divided
        ' by the selected WaveLen entry times 0.001, followed by " WVL)" or "λ)". For example, 0.5
        ' with a wavelength entry of 500 gives 0.5/0.5, shown as 1.00E+00.
        If ComAnalysis.AspgControlOption = 2 Then ' 05/01/21
            strPV = "("
            ' The operands are Double, so a zero wavelength entry yields infinity or NaN here
            ' rather than raising an error.
            PV_WL = DEFINI.as_ydmax / (ComAnalysis.WaveLen(ComAnalysis.SPDwaveNbr) * 0.001)
            strTEMP = VB6.Format(PV_WL, "0.00E+00")
            If ComAnalysis.Language = "ENG" Then
                strPV = strPV & strTEMP & " WVL)"
            Else
                strPV = strPV & strTEMP & "λ)"
            End If
            PIC_size = GrTMP.MeasureString(strPV, PIC_Font)
            PWX = PIC_size.Width
            PHY_T = PIC_size.Height
            PX_T = AspP.Width * 0.93 - PWX - PHY_T * 0.1
            ' The extra line is placed one measured text height below the label above it.
            PY_T = (PY_T + PHY_T)
            GrTMP.DrawString(strPV, PIC_Font, System.Drawing.Brushes.Black, PX_T, PY_T)
        End If

        strPV = VB6.Format(DEFINI.as_ydmin, "0.000E+00")
        ' Option 4 replaces the minimum label with zero, whatever as_ydmin holds. Option 2's extra
        ' line uses as_ydmin, but both branches test the same setting, so they never apply
        ' together.
        If ComAnalysis.AspgControlOption = 4 Then
            strPV = "0.000E+00"
        End If
        strPV = VB6.Format(strPV, "@@@@@@@@@")


        If ComAnalysis.Language = "ENG" Then
            strPV = strPV
        Else
            strPV = strPV & "▲"
        End If


        PIC_size = GrTMP.MeasureString(strPV, PIC_Font)
        PWX = PIC_size.Width
        PHY_T = PIC_size.Height
        PX_T = AspP.Width * 0.93 - PWX - PHY_T * 0.1
        ' The min label's bottom lines up with the bar's bottom: 0.93H + 0.02H minus the text
        ' height ends at 95% of the height.
        PY_T = AspP.Height * 0.93 - PHY_T + AspP.Height * 0.02

        GrTMP.DrawString(strPV, PIC_Font, System.Drawing.Brushes.Black, PX_T, PY_T)

        If ComAnalysis.AspgControlOption = 2 Then ' 05/01/21
            strPV = "("
            PV_WL = DEFINI.as_ydmin / (ComAnalysis.WaveLen(ComAnalysis.SPDwaveNbr) * 0.001)
            strTEMP = VB6.Format(PV_WL, "0.00E+00")
            If ComAnalysis.Language = "ENG" Then
                strPV = strPV & strTEMP & " WVL)"
            Else
                strPV = strPV & strTEMP & "λ)"
            End If
            PIC_size = GrTMP.MeasureString(strPV, PIC_Font)
            PWX = PIC_size.Width
            PHY_T = PIC_size.Height
            PX_T = AspP.Width * 0.93 - PWX - PHY_T * 0.1
            ' Because the min label ends at the bar's bottom, this wavelength line is drawn below
            ' the bar.
            PY_T = (PY_T + PHY_T)
            GrTMP.DrawString(strPV, PIC_Font, System.Drawing.Brushes.Black, PX_T, PY_T)
        End If
        ' GrTMP, the font and the brush are released here; the bitmap itself stays with AspP.
        GrTMP.Dispose()
        PIC_Font.Dispose()
        PIC_ForeBrush.Dispose()

        ' Invalidate makes AspP repaint so the legend just drawn on its image becomes visible.
        AspP.Invalidate()

    End Sub


    ''' <summary>
    ''' Maps PVT to the colour the ColorHanrei legend shows at the same relative height and returns
    ''' it in iR, iG and iB. The range is cut into six segments: iDIV picks the segment, and iFrct
    ''' (0 to 128) gives the position inside it, which is added to or subtracted from that segment's
    ''' base colour. Values below PV_min give (128,0,128), values past the last segment give
    ''' (128,0,0), and PVT, PV_min and PV_max are only read.
    ''' </summary>
    Private Sub ColorSelect(ByRef PVT As Double, ByRef PV_min As Double, ByRef PV_max As Double, ByRef iR As Integer, ByRef iG As Integer, ByRef iB As Integer)
        '----------------------------------------------------------------------
        '		機能：値に対応するカラーの選択
        ' 		返値：なし
        '----------------------------------------------------------------------
        Dim PV_RNG As Double
        Dim iDIV As Integer  ' カラーパレット用の区分け
        Dim PVM As Double  ' 端数(ミドルバーの端数を求める時間短縮用)
        Dim iFrct As Integer


        ' Equal limits would make PV_RNG zero and the divisions below produce infinity or NaN, so
        ' a flat range gets the below-range colour directly.
        If PV_max = PV_min Then
            iR = 128
            iG = 0
            iB = 128
        Else
            PV_RNG = (PV_max - PV_min) / 6

            ' Subtracting 0.5 before CInt, which rounds halves to even, approximates a floor.
            ' Example with PV_min 0, PV_max 6 and PVT 2.3: PV_RNG is 1, iDIV = CInt(1.8) = 2, PVM
            ' = 0.3, iFrct = CInt(37.9) = 38, and segment 2 gives (0,165,217).
            iDIV = CInt((PVT - PV_min) / PV_RNG - 0.5)
            PVM = (PVT - PV_min) - (PV_RNG * iDIV)

            ' Halves round to even, so iFrct runs from 0 to 128. At a boundary such as (PVT -
            ' PV_min)/PV_RNG = 3, iDIV rounds to 2 and iFrct to 128, and every branch below keeps
            ' each channel within 0..255.
            iFrct = CInt(128 * PVM / PV_RNG - 0.5)
            Select Case iDIV
                Case Is < 0
                    iR = 128
                    iG = 0
                    iB = 128
                Case 0
                    iR = 128 - iFrct
                    iG = 0
                    iB = 127 + iFrct
                Case 1
                    iR = 0
                    iG = iFrct
                    iB = 255
                Case 2
                    iR = 0
                    iG = 127 + iFrct
                    iB = 255 - iFrct
                Case 3
                    iR = 127 + iFrct
                    iG = 255
                    iB = 0
                Case 4
                    iR = 255
                    iG = 255 - iFrct
                    iB = 0
                Case 5
                    iR = 255 - iFrct
                    iG = 0
                    iB = 0
                ' PVT equal to PV_max also lands here, because CInt(5.5) is 6.
                Case Is > 5
                    iR = 128
                    iG = 0
                    iB = 0
            End Select


        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' Draws the grey-scale counterpart of ColorHanrei, using the same bar position and labels. Its
    ''' 49 grey bands rise from 80 to 224 in steps of 3, in six groups whose bases (80, 104, 128,
    ''' 152, 176 and 200) are the levels GreySelect uses.
    ''' </summary>
    Private Sub GreyHanrei()
        '----------------------------------------------------------------------
        '		機能：白黒濃淡カラー凡例の描画
        ' 		返値：なし
        '----------------------------------------------------------------------
        Dim PX_a As Double
        Dim PY_a As Double
        Dim PY_be As Double
        Dim PWX As Double
        Dim PHY As Double
        Dim PX_T As Single
        Dim PY_T As Single
        Dim iDIV As Short
        Dim strPV As String
        Dim strTEMP As String
        Dim PV_WL As Double

        Dim GrTMP As System.Drawing.Graphics

        If AspP.Image Is Nothing Then
            AspP.Image = New Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
        End If

        GrTMP = System.Drawing.Graphics.FromImage(AspP.Image)

        Dim PIC_Font As New System.Drawing.Font("ＭＳ 明朝", 9, System.Drawing.FontStyle.Regular)
        Dim PIC_ForeBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)

        '------------------------
        ' カラーパレットの座標
        '------------------------
        Dim PIC_size As New System.Drawing.SizeF

        PX_a = AspP.Width * 0.93 ' カラーパレットの左上X座標
        PY_a = AspP.Height * 0.95 ' カラーパレットの左上Y座標
        PY_be = AspP.Width * 0.95
        ' Unlike ColorHanrei, PHY stays a Double here, so the bands are not rounded to whole
        ' pixels and the bar height follows 67% of AspP's height.
        PHY = AspP.Height * 0.67 / 48 ' カラーバーの高さ/48色

        For iDIV = 0 To 8
            PY_a = PY_a - PHY
            '---------------------------------------------------------------------------
            ' (R,G,B)=( 80+ 3N, 80+ 3N, 80+ 3N),  N=0--8
            '---------------------------------------------------------------------------
            Dim PICBr1 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 80 + 3 * iDIV, 80 + 3 * iDIV, 80 + 3 * iDIV))
            ' The bar width, PY_be - PX_a, is 2% of AspP's width.
            GrTMP.FillRectangle(PICBr1, CSng(PX_a), CSng(PY_a), CSng(PY_be - PX_a), CSng(PHY))

            PICBr1.Dispose()
        Next iDIV

        For iDIV = 1 To 8
            PY_a = PY_a - PHY
            '---------------------------------------------------------------------------
            ' (R,G,B)=(104+ 3N,104+ 3N,104+ 3N),  N=1--8
            '---------------------------------------------------------------------------
            Dim PICBr2 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 104 + 3 * iDIV, 104 + 3 * iDIV, 104 + 3 * iDIV))
            GrTMP.FillRectangle(PICBr2, CSng(PX_a), CSng(PY_a), CSng(PY_be - PX_a), CSng(PHY))

            PICBr2.Dispose()
        Next iDIV

        For iDIV = 1 To 8
            PY_a = PY_a - PHY
            '---------------------------------------------------------------------------
            ' (R,G,B)=(128+ 3N,128+ 3N,128+ 3N),  N=1--8
            '---------------------------------------------------------------------------
            Dim PICBr3 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 128 + 3 * iDIV, 128 + 3 * iDIV, 128 + 3 * iDIV))
            GrTMP.FillRectangle(PICBr3, CSng(PX_a), CSng(PY_a), CSng(PY_be - PX_a), CSng(PHY))

            PICBr3.Dispose()
        Next iDIV

        For iDIV = 1 To 8
            PY_a = PY_a - PHY
            '---------------------------------------------------------------------------
            ' (R,G,B)=(152+ 3N,152+ 3N,152+ 3N),  N=1--8
            '---------------------------------------------------------------------------
            Dim PICBr4 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 152 + 3 * iDIV, 152 + 3 * iDIV, 152 + 3 * iDIV))
            GrTMP.FillRectangle(PICBr4, CSng(PX_a), CSng(PY_a), CSng(PY_be - PX_a), CSng(PHY))

            PICBr4.Dispose()
        Next iDIV

        For iDIV = 1 To 8
            PY_a = PY_a - PHY
            '---------------------------------------------------------------------------
            ' (R,G,B)=(176+ 3N,176+ 3N,176+ 3N),  N=1--8
            '---------------------------------------------------------------------------
            Dim PICBr5 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 176 + 3 * iDIV, 176 + 3 * iDIV, 176 + 3 * iDIV))
            GrTMP.FillRectangle(PICBr5, CSng(PX_a), CSng(PY_a), CSng(PY_be - PX_a), CSng(PHY))

            PICBr5.Dispose()
        Next iDIV

        For iDIV = 1 To 8
            PY_a = PY_a - PHY
            '---------------------------------------------------------------------------
            ' (R,G,B)=(200+ 3N,200+ 3N,200+ 3N),  N=1--8
            '---------------------------------------------------------------------------
            Dim PICBr6 As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 200 + 3 * iDIV, 200 + 3 * iDIV, 200 + 3 * iDIV))
            GrTMP.FillRectangle(PICBr6, CSng(PX_a), CSng(PY_a), CSng(PY_be - PX_a), CSng(PHY))

            PICBr6.Dispose()
        Next iDIV

        '------------------------
        ' カラーパレットの最大・最小表示
        '------------------------
        strPV = VB6.Format(DEFINI.as_ydmax, "0.000E+00")
        strPV = VB6.Format(strPV, "@@@@@@@@@")
        If ComAnalysis.Language = "ENG" Then
            strPV = strPV
        Else
            strPV = strPV & "▲"
        End If
        PIC_size = GrTMP.MeasureString(strPV, PIC_Font)
        PWX = PIC_size.Width
        ' From here on PHY is reused as the measured text height, so all bar drawing must come
        ' before this point.
        PHY = PIC_size.Height
        PX_T = AspP.Width * 0.93 - PWX - PHY * 0.1
        ' Unlike ColorHanrei, this places the label's bottom, not its top, at 28% of the height,
        ' one text height higher than the colour legend's max label.
        PY_T = AspP.Height * 0.26 - PHY + AspP.Height * 0.02

        GrTMP.DrawString(strPV, PIC_Font, System.Drawing.Brushes.Black, PX_T, PY_T)

        If ComAnalysis.AspgControlOption = 2 Then
            strPV = "("
            PV_WL = DEFINI.as_ydmax / (ComAnalysis.WaveLen(ComAnalysis.SPDwaveNbr) * 0.001)
            strTEMP = VB6.Format(PV_WL, "0.00E+00")
            If ComAnalysis.Language = "ENG" Then
                strPV = strPV & strTEMP & " WVL)"
            Else
                strPV = strPV & strTEMP & "λ)"
            End If
            PIC_size = GrTMP.MeasureString(strPV, PIC_Font)
            PWX = PIC_size.Width
            PHY = PIC_size.Height
            PX_T = AspP.Width * 0.93 - PWX - PHY * 0.1
            PY_T = (PY_T + PHY)
            GrTMP.DrawString(strPV, PIC_Font, System.Drawing.Brushes.Black, PX_T, PY_T)
        End If

        strPV = VB6.Format(DEFINI.as_ydmin, "0.000E+00")
        ' As in ColorHanrei, option 4 forces the minimum label to zero.
        If ComAnalysis.AspgControlOption = 4 Then
            strPV = "0.000E+00"
        End If
        strPV = VB6.Format(strPV, "@@@@@@@@@")
        If ComAnalysis.Language = "ENG" Then
            strPV = strPV
        Else
            strPV = strPV & "▲"
        End If
        PIC_size = GrTMP.MeasureString(strPV, PIC_Font)
        PWX = PIC_size.Width
        PHY = PIC_size.Height
        PX_T = AspP.Width * 0.93 - PWX - PHY * 0.1
        ' The label's bottom meets the bar's bottom at 95% of the height.
        PY_T = AspP.Height * 0.93 - PHY + AspP.Height * 0.02

        GrTMP.DrawString(strPV, PIC_Font, System.Drawing.Brushes.Black, PX_T, PY_T)

        If ComAnalysis.AspgControlOption = 2 Then
            strPV = "("
            PV_WL = DEFINI.as_ydmin / (ComAnalysis.WaveLen(ComAnalysis.SPDwaveNbr) * 0.001)
            strTEMP = VB6.Format(PV_WL, "0.00E+00")
            If ComAnalysis.Language = "ENG" Then
                strPV = strPV & strTEMP & " WVL)"
            Else
                strPV = strPV & strTEMP & "λ)"
            End If
            PIC_size = GrTMP.MeasureString(strPV, PIC_Font)

            PWX = PIC_size.Width
            PHY = PIC_size.Height
            PX_T = AspP.Width * 0.93 - PWX - PHY * 0.1
            ' This places the wavelength line below the bar's bottom edge.
            PY_T = (PY_T + PHY)
            GrTMP.DrawString(strPV, PIC_Font, System.Drawing.Brushes.Black, PX_T, PY_T)
        End If
        GrTMP.Dispose()
        PIC_Font.Dispose()
        PIC_ForeBrush.Dispose()

        AspP.Invalidate()

    End Sub

    ''' <summary>
    ''' Grey counterpart of ColorSelect. It uses the same six-segment split, but iFrct spans 0 to 24
    ''' and is added equally to all three channels on bases 80 to 200, so the result is a grey level
    ''' from 80 to 224. Below-range values and a flat range give 80, and values past the last
    ''' segment give 224.
    ''' </summary>
    Private Sub GreySelect(ByRef PVT As Double, ByRef PV_min As Double, ByRef PV_max As Double, ByRef iR As Integer, ByRef iG As Integer, ByRef iB As Integer)
        '----------------------------------------------------------------------
        '		機能：値に対応する白黒濃淡カラーの選択
        ' 		返値：なし
        '----------------------------------------------------------------------
        Dim PV_RNG As Double
        Dim iDIV As Integer  ' カラーパレット用の区分け
        Dim PVM As Double  ' 端数(ミドルバーの端数を求める時間短縮用)
        Dim iFrct As Integer


        If PV_max = PV_min Then
            iR = 80
            iG = 80
            iB = 80
        Else
            PV_RNG = (PV_max - PV_min) / 6

            iDIV = CInt((PVT - PV_min) / PV_RNG - 0.5)
            PVM = (PVT - PV_min) - (PV_RNG * iDIV)

            ' Example with PV_min 0, PV_max 6 and PVT 2.3: iDIV is 2, PVM is 0.3, and iFrct =
            ' CInt(7.2 - 0.5) = 7, giving grey level 135.
            iFrct = CInt(24 * PVM / PV_RNG - 0.5)

            Select Case iDIV
                Case Is < 0
                    iR = 80
                    iG = 80
                    iB = 80
                Case 0
                    iR = 80 + iFrct
                    iG = 80 + iFrct
                    iB = 80 + iFrct
                Case 1
                    iR = 104 + iFrct
                    iG = 104 + iFrct
                    iB = 104 + iFrct
                Case 2
                    iR = 128 + iFrct
                    iG = 128 + iFrct
                    iB = 128 + iFrct
                Case 3
                    iR = 152 + iFrct
                    iG = 152 + iFrct
                    iB = 152 + iFrct
                Case 4
                    iR = 176 + iFrct
                    iG = 176 + iFrct
                    iB = 176 + iFrct
                Case 5
                    iR = 200 + iFrct
                    iG = 200 + iFrct
                    iB = 200 + iFrct
                ' PVT at PV_max lands here too, since CInt(5.5) is 6.
                Case Is > 5
                    iR = 224
                    iG = 224
                    iB = 224
            End Select


        End If

        Exit Sub

    End Sub
End Class
