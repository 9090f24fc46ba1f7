Option Strict Off
Option Explicit On

Partial Friend Class AspG
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Draws the Akima spline through the data points AspStepSV..AspStepEV over the frame and
	''' points of PlotBase and PlotInpData, sampled at NakimaV points (101 when unset).
	''' </summary>
	Private Sub SplineD2plot()
		Dim i, n, ns As Integer
		Dim x, s, ds, d2s As Double
		Dim px, py, qx, qy As Single
		n = DEFINI.AspStepEV - DEFINI.AspStepSV + 1
		If n < 2 Then Exit Sub
		Dim xs(n - 1), ys(n - 1), c(3 + n + (n - 1) * 4 - 1) As Double
		For i = 0 To n - 1
			xs(i) = DEFINI.Xdata(DEFINI.AspStepSV + i)
			ys(i) = DEFINI.Ydata(DEFINI.AspStepSV + i)
		Next i
		CuSpline.BuildAkimaSpline(xs, ys, n, c)

		If AspP.Image Is Nothing Then
			AspP.Image = New Bitmap(AspP.ClientRectangle.Width, AspP.ClientRectangle.Height)
		End If
		Dim G As Graphics = Graphics.FromImage(AspP.Image)
		Dim fnt As New Font("ＭＳ 明朝", 10, FontStyle.Regular)

		ns = DEFINI.NakimaV
		If ns < 2 Then ns = 101
		For i = 0 To ns - 1
			x = xs(0) + (xs(n - 1) - xs(0)) * i / (ns - 1)
			CuSpline.SplineDifferentiation(c, x, s, ds, d2s)
			qx = (x - as_xdmin) * as_xsca + as_xzero
			qy = -(s - as_ydmin) * as_ysca + as_yzero
			If i > 0 Then G.DrawLine(Pens.Blue, px, py, qx, qy)
			px = qx
			py = qy
		Next i

		' Legend at the right edge, on the row of the initial-value legend of PlotIniKei.
		Dim r3 As String = " － スプライン補間"
		Dim sz As SizeF = G.MeasureString(r3, fnt)
		G.DrawString(r3, fnt, Brushes.Blue, AspP.Width - sz.Width, sz.Height * 1.5F)

		G.Dispose()
		AspP.Invalidate()
	End Sub
End Class
