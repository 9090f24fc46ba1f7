<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Friend Partial Class NelderMeadOptim
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Form_Initialize_Renamed()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents N1ScopeBox As System.Windows.Forms.TextBox
	Public WithEvents NVScopeBox As System.Windows.Forms.TextBox
	Public WithEvents EscButton As System.Windows.Forms.Button
	Public WithEvents _RanButton_1 As System.Windows.Forms.RadioButton
	Public WithEvents _RanButton_0 As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents ThScopeBox As System.Windows.Forms.TextBox
	Public WithEvents CoefScopeBox As System.Windows.Forms.TextBox
	Public WithEvents ConicScopeBox As System.Windows.Forms.TextBox
	Public WithEvents CvScopeBox As System.Windows.Forms.TextBox
	Public WithEvents VariScopeBox As System.Windows.Forms.TextBox
	Public WithEvents TextBox_Iters As System.Windows.Forms.TextBox
	Public WithEvents CloseButton As System.Windows.Forms.Button
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
#End Region
End Class
