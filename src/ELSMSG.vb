' Shows a window that paints ComAnalysis.FileText onto DrawP. Loading refreshes DrawP and keeps
' the form above others; each Paint clears DrawP to white, writes the text in black 10 pixels in
' from its top-left corner, then clears the topmost flag, so the form stays in front only until
' painted.
Option Strict Off
Option Explicit On
Friend Class ELSMSG
	Inherits System.Windows.Forms.Form
	Private Sub ELSMSG_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		DrawP.Refresh()
		Me.TopMost = True
	End Sub
	
	
	Private Sub ELSMSG_Paint(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim cssk As String = ""
        Dim mw, mh As Double
        Dim aaaaa As Double
        Dim g As Graphics = DEFINI.AutoRedraw(DrawP)
        Dim fo As Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim sb As SolidBrush = New SolidBrush(Color.Black)
        Dim dd As SizeF
        g.Clear(Color.White)
        dd = g.MeasureString(cssk, fo)
        Dim mm As Single = dd.Width
        mw = mm
        mh = Me.ClientRectangle.Width
        aaaaa = Me.ClientRectangle.Height
        Dim cw, cs As Single
        Dim cc As String = ComAnalysis.FileText
        cw = 10
        cs = 10
        g.DrawString(cc, fo, Brushes.Black, cw, cs)
        ' Each paint creates a new font, brush and graphics, so all three are released here.
        fo.Dispose()
        sb.Dispose()
        g.Dispose()
        Me.TopMost = False

    End Sub
End Class
