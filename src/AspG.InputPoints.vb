' Draws the input data as a scatter plot on AspP's bitmap: a framed plot area, axes through zero
' when they fall inside it, range labels, ticks, captions and one dot per observation. Every
' position comes from the shared defini fields. as_xzero and as_yzero are the frame's lower-left
' corner in pixels, and as_xsca and as_ysca turn data units into pixels. Screen y grows downward,
' so the scaled data y is subtracted. The picture box shows the result only after the closing
' Invalidate.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class AspG
	Inherits System.Windows.Forms.Form

	' The two AspgControlOption values whose plots carry no title, as in PlotInpData2 and AspG2's
	' PlotInpData3: 2 for the OPD map and 4 for the PSF (RayEval1's SplineExe sets them).
	Private Enum enmControlOption As Short
		ControlTotal0 = 2
		ControlTotalFit = 4
	End Enum

	''' <summary>
	''' Needs defini's scale, range and data arrays filled before it is called, and plots
	''' Xdata/Ydata indices NDPstat through NDPend.
	''' </summary>
	Private Sub PlotInpData()

		' The bitmap is made once at the client size; later calls clear and redraw that same
		' image, so it keeps its first size.
		If AspP.Image Is Nothing Then
			AspP.Image = New Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
		End If


		Dim G As Graphics = Graphics.FromImage(AspP.Image)
		Dim MojiPen As Pen

		G.FillRectangle(Brushes.White, G.VisibleClipBounds)

		MojiPen = Pens.Black
		Dim Moji As String
		'Rem　枠線を描く

		Dim ff As Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
		Dim ss As SizeF
		Dim MOJIH, MOJIV As Double
		Dim sb As System.Drawing.SolidBrush = New SolidBrush(Color.Black)
		DEFINI.AspSizeF = ss

		' The handler disposes the Graphics, font and brush created above, so errors from here on
		' still release them.
		On Error GoTo ErrHandler

		Dim ss1, ss2 As Single
		Dim ssy1, ssy2 As Single

		ss1 = defini.as_xzero
		ssy1 = defini.as_yzero
		' Frame width is the data span times the scale; for example, xdmin -1, xdmax 3, as_xsca 50
		' and as_xzero 60 give a bottom edge from 60 to 260.
		ss2 = defini.as_xzero + (defini.as_xdmax - defini.as_xdmin) * defini.as_xsca
		ssy2 = defini.as_yzero
		G.DrawLine(Pens.Black, ss1, ssy1, ss2, ssy2)

		ss1 = defini.as_xzero + (defini.as_xdmax - defini.as_xdmin) * defini.as_xsca
		ssy1 = defini.as_yzero
		ss2 = defini.as_xzero + (defini.as_xdmax - defini.as_xdmin) * defini.as_xsca
		ssy2 = defini.as_yzero - (defini.as_ydmax - defini.as_ydmin) * defini.as_ysca
		G.DrawLine(Pens.Black, ss1, ssy1, ss2, ssy2)

		ss1 = defini.as_xzero + (defini.as_xdmax - defini.as_xdmin) * defini.as_xsca
		ssy1 = defini.as_yzero - (defini.as_ydmax - defini.as_ydmin) * defini.as_ysca
		ss2 = defini.as_xzero
		ssy2 = defini.as_yzero - (defini.as_ydmax - defini.as_ydmin) * defini.as_ysca
		G.DrawLine(Pens.Black, ss1, ssy1, ss2, ssy2)
		ss1 = defini.as_xzero
		ssy1 = defini.as_yzero - (defini.as_ydmax - defini.as_ydmin) * defini.as_ysca
		ss2 = defini.as_xzero
		ssy2 = defini.as_yzero
		G.DrawLine(Pens.Black, ss1, ssy1, ss2, ssy2)


		Dim ttyy, ttyy2 As Double
		Dim ttxx, ttxx2 As Double
		ttyy = defini.as_yzero
		ttyy2 = defini.as_yzero - (defini.as_ydmax - defini.as_ydmin) * defini.as_ysca
		ttxx = defini.as_xzero
		ttxx2 = defini.as_xzero + (defini.as_xdmax - defini.as_xdmin) * defini.as_xsca
		'Rem　Ｙ軸を描く
		If (defini.as_xzero - defini.as_xdmin * defini.as_xsca >= ttxx And defini.as_xzero - defini.as_xdmin * defini.as_xsca <= ttxx2) Then
			' Data x = 0 maps to as_xzero - xdmin*as_xsca; in the example that is 110, inside
			' 60..260, so this axis is drawn, while xdmin 1 would give 10 and skip it.
			ss1 = defini.as_xzero - defini.as_xdmin * defini.as_xsca
			ssy1 = defini.as_yzero
			ss2 = defini.as_xzero - defini.as_xdmin * defini.as_xsca
			ssy2 = defini.as_yzero - (defini.as_ydmax - defini.as_ydmin) * defini.as_ysca
			G.DrawLine(Pens.Black, ss1, ssy1, ss2, ssy2)
		End If

		'Rem　Ｘ軸を描く
		If (defini.as_yzero + defini.as_ydmin * defini.as_ysca <= ttyy And defini.as_yzero + defini.as_ydmin * defini.as_ysca >= ttyy2) Then
			' Data y = 0 maps to as_yzero + ydmin*as_ysca; the bounds test is reversed because
			' ttyy2 lies above ttyy on screen.
			ss1 = defini.as_xzero
			ssy1 = defini.as_yzero + defini.as_ydmin * defini.as_ysca
			ss2 = defini.as_xzero + (defini.as_xdmax - defini.as_xdmin) * defini.as_xsca
			ssy2 = defini.as_yzero + defini.as_ydmin * defini.as_ysca
			G.DrawLine(Pens.Black, ss1, ssy1, ss2, ssy2)
		End If
		Dim vhx, vhy As Single

        ' Options 2 and 4 skip only the title; every other caption is still drawn.
        If ComAnalysis.AspgControlOption = enmControlOption.ControlTotal0 Or ComAnalysis.AspgControlOption = enmControlOption.ControlTotalFit Then
            GoTo PLOT20
        End If
        'Rem　タイトル表示
        Moji = Mid(defini.Asp_Title, 1, 60)
        ' The title is cut to its first 60 characters and set half a text height in from the
        ' top-left.
        ss = G.MeasureString(Moji, ff)
        MOJIH = ss.Width
        MOJIV = ss.Height
        vhx = MOJIV * 0.5
        vhy = MOJIV * 0.5
           G.DrawString(Moji, ff, Brushes.Black, vhx, vhy)
PLOT20:
		'Rem　データ値
		Moji = " ･ データ値"
		ss = G.MeasureString(Moji, ff)
		MOJIH = ss.Width
		MOJIV = ss.Height
		vhx = AspP.Width - MOJIH
		vhy = MOJIV * 0.5
		G.DrawString(Moji, ff, Brushes.Black, vhx, vhy)

		Moji = "x"

		' An empty AspFuncVar, or a spline mode other than 0 or 1, keeps the default captions "x"
		' and "F(x)".
		If defini.AspFuncVar <> "" Then
			If defini.AspSplineMode = 0 Then
				' Looked up by name and read late-bound, which Option Strict Off allows.
				Moji = CType(AspFit.Controls("FxVar"), Object).Text
			End If
			If defini.AspSplineMode = 1 Then
                Moji = CType(AspFit2.Controls.Item("FxVar"), Object).Text
			End If
		End If

		ss = G.MeasureString(Moji, ff)
		MOJIH = ss.Width
		MOJIV = ss.Height
		vhx = ttxx2 + MOJIV * 0.5
		vhy = ttyy - MOJIV * 0.5
		G.DrawString(Moji, ff, Brushes.Black, vhx, vhy)
		Dim tfx As String

		tfx = "F(x)"
		If defini.AspFuncVar <> "" Then
			If defini.AspSplineMode = 0 Then
				tfx = AspFit.FxVar.Text
				tfx = "F(" & tfx & ")"
			End If
			If defini.AspSplineMode = 1 Then
				tfx = AspFit2.FxVar.Text
				tfx = "F(" & tfx & ")"
			End If
		End If

		ss = G.MeasureString(tfx, ff)
		ss1 = ss.Width
		ssy1 = ss.Height
		vhx = ttxx - ss1 * 0.5
		vhy = ttyy2 - ssy1 * 1.2
        G.DrawString(tfx, ff, Brushes.Black, vhx, vhy)

		Moji = VB6.Format(defini.as_xdmax, "0.00000E+00")
		' This second Format pads the scientific string with leading spaces to eleven characters.
		Moji = VB6.Format(Moji, "@@@@@@@@@@@")
		ss = G.MeasureString(Moji, ff)
		MOJIH = ss.Width
		MOJIV = ss.Height

        vhx = ttxx2 - MOJIH * 0.5
        vhy = ttyy + MOJIV * 0.5
        G.DrawString(Moji, ff, Brushes.Black, vhx, vhy)

		Moji = VB6.Format(defini.as_xdmin, "0.00000E+00")
		Moji = VB6.Format(Moji, "@@@@@@@@@@@")
		ss = G.MeasureString(Moji, ff)
		MOJIH = ss.Width
		MOJIV = ss.Height
        vhx = ttxx - MOJIH * 0.5
        vhy = ttyy + MOJIV * 0.5
        G.DrawString(Moji, ff, Brushes.Black, vhx, vhy)

		ss = G.MeasureString("X", ff)
		MOJIH = ss.Width
		MOJIV = ss.Height
		Dim xx As Double
		' Ten equal steps give eleven ticks with both corners included, one every 20 pixels in the
		' example frame, each half a text height long below the edge.
		xx = (ttxx2 - ttxx) / 10
		Dim ii As Short
		Dim jj As Double

		For ii = 0 To 10
			jj = ttxx + xx * ii
			ss1 = jj
			ssy1 = ttyy
			ss2 = jj
            ssy2 = ttyy + MOJIV * 0.5
            G.DrawLine(Pens.Black, ss1, ssy1, ss2, ssy2)
		Next ii

		Dim yy As Double

        Moji = VB6.Format(defini.as_ydmax, "0.00000E+00")
        Moji = VB6.Format(Moji, "@@@@@@@@@@@")
        ss = G.MeasureString(Moji, ff)
        MOJIH = ss.Width
        MOJIV = ss.Height
        ' The Y labels sit 1.1 label widths left of the frame's left edge, level with its top and
        ' bottom.
        vhx = ttxx - MOJIH * 1.1
        vhy = ttyy2 - MOJIV * 0.5
        G.DrawString(Moji, ff, Brushes.Black, vhx, vhy)

		Moji = VB6.Format(defini.as_ydmin, "0.00000E+00")
		Moji = VB6.Format(Moji, "@@@@@@@@@@@")
		ss = G.MeasureString(Moji, ff)
		MOJIH = ss.Width
		MOJIV = ss.Height
        vhx = ttxx - MOJIH * 1.1
        vhy = ttyy - MOJIV * 0.5
        G.DrawString(Moji, ff, Brushes.Black, vhx, vhy)

		ss = G.MeasureString("Y", ff)
		MOJIH = ss.Width
		MOJIV = ss.Height
		' yy is negative because ttyy2 is above ttyy, so these ticks walk upward from the bottom
		' and point left.
		yy = (ttyy2 - ttyy) / 10
		For ii = 0 To 10
			jj = ttyy + yy * ii
			ss1 = ttxx
			ssy1 = jj
			ss2 = ttxx - MOJIV * 0.5
			ssy2 = jj
			G.DrawLine(Pens.Black, ss1, ssy1, ss2, ssy2)
		Next ii

		'Rem　評価区間表示
		Moji = "評価区間 ステップ" & Str(defini.AspStepSV) & "-" & Str(defini.AspStepEV) & "（全区間 " & Str(1) & "-" & Str(defini.NOBS) & "）"
		' Str puts a leading space before non-negative numbers, which spaces out the step range.
		ss = G.MeasureString(Moji, ff)
		MOJIH = ss.Width
		MOJIV = ss.Height
        AspP.ForeColor = Color.Black
		vhx = MOJIV * 0.5
		vhy = MOJIV * 0.5 + MOJIV
        G.DrawString(Moji, ff, Brushes.Black, vhx, vhy)

		Dim ix, iy As Single
		Dim im As Short

		For im = defini.NDPstat To defini.NDPend
			' This uses the same mapping as the frame, so (xdmin, ydmin) lands on the lower-left
			' corner; points outside the range are not clipped.
			ix = (defini.Xdata(im) - defini.as_xdmin) * defini.as_xsca + defini.as_xzero
			iy = -(defini.Ydata(im) - defini.as_ydmin) * defini.as_ysca + defini.as_yzero
            G.FillEllipse(Brushes.Black, ix - 2, iy - 2, 4, 4)
		Next im
		G.Dispose()
		ff.Dispose()
		sb.Dispose()
		' On the error path below, the partly drawn bitmap is not invalidated; that path only
		' resets the cursor and reports Err.Number.
		AspP.Invalidate()

		Exit Sub
ErrHandler: 
		G.Dispose()
		ff.Dispose()
		sb.Dispose()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		MsgBox("予期しないエラーが発生しました" & vbCrLf & "PlotInpData Err.Number=" & Err.Number, MsgBoxStyle.OkOnly, defini.AppName)
	End Sub
End Class
