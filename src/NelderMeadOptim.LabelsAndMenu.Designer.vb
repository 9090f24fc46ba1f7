Partial Friend Class NelderMeadOptim
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents NMexeButton As System.Windows.Forms.Button
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents N1ScopeLabel As System.Windows.Forms.Label
	Public WithEvents NVScopeLabel As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Line1 As System.Windows.Forms.Label
	Public WithEvents ThScopeLabel As System.Windows.Forms.Label
	Public WithEvents CoefScopeLabel As System.Windows.Forms.Label
	Public WithEvents ConicScopeLabel As System.Windows.Forms.Label
	Public WithEvents ScopeLabel As System.Windows.Forms.Label
	Public WithEvents CvScopeLabel As System.Windows.Forms.Label
	Public WithEvents VariScopeLabel As System.Windows.Forms.Label
	Public WithEvents Label_msg As System.Windows.Forms.Label
	Public WithEvents Label_iter As System.Windows.Forms.Label
	Public WithEvents RanButton As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents MnuClose As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MnuReSet As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
#End Region
End Class
