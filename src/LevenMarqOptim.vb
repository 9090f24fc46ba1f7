' Declares the controls of a Windows Forms window: four labels, a VB6-style radio button array and
' a menu strip with three menu items, each declared WithEvents so Handles clauses can bind their
' events.
Partial Friend Class LevenMarqOptim
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents DampScaleLabel As System.Windows.Forms.Label
	Public WithEvents DampIniLabel As System.Windows.Forms.Label
	Public WithEvents Label_msg As System.Windows.Forms.Label
	Public WithEvents Label_iter As System.Windows.Forms.Label
	''' <summary>
	''' Groups radio buttons as one VB6-style control array, so a single handler can serve every
	''' button and tell them apart by index.
	''' </summary>
	Public WithEvents RanButton As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents MnuClose As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MnuReSet As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
#End Region 
End Class
