<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class LevenMarqOptim
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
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
	Public WithEvents EscapeDtTBox As System.Windows.Forms.TextBox
	Public WithEvents EscButton As System.Windows.Forms.Button
	Public WithEvents _LdrawButton_1 As System.Windows.Forms.RadioButton
	Public WithEvents _LDrawButton_0 As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents IterImproveBox As System.Windows.Forms.TextBox
	Public WithEvents EscapeWsBox As System.Windows.Forms.TextBox
	Public WithEvents EscapeHsBox As System.Windows.Forms.TextBox
	Public WithEvents DampScaleBox As System.Windows.Forms.TextBox
	Public WithEvents DampIniBox As System.Windows.Forms.TextBox
	Public WithEvents DlsIterMax As System.Windows.Forms.TextBox
	Public WithEvents CloseButton As System.Windows.Forms.Button
	Public WithEvents LMexeButton As System.Windows.Forms.Button
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents EscapeDtTLabel As System.Windows.Forms.Label
	Public WithEvents EscWscaleLabel As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Line1 As System.Windows.Forms.Label
	Public WithEvents IterImproveLabel As System.Windows.Forms.Label
	Public WithEvents EscapeWsLabel As System.Windows.Forms.Label
	Public WithEvents EscapeHsLabel As System.Windows.Forms.Label
	Public WithEvents DLSlabel As System.Windows.Forms.Label
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Friend WithEvents EscWscaleBox As System.Windows.Forms.TextBox
#End Region 
End Class
