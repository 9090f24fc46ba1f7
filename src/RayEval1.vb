' Declares a form's controls and its private numeric working storage. The constructor builds the
' controls through InitializeComponent, and Dispose releases the component container before the
' base form cleans up. The fixed-size arrays start at zero, and the arrays declared without bounds
' stay Nothing until code of the class sizes them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class RayEval1
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' The component container is released only on an explicit Dispose, not on the finalizer
		' path.
		If Disposing Then
			' The container can be Nothing when no designer component needed one.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base form is disposed in both cases, after the container.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents _OptionButton_4 As System.Windows.Forms.RadioButton
	Public WithEvents _OptionButton_3 As System.Windows.Forms.RadioButton
	Public WithEvents _OptionButton_2 As System.Windows.Forms.RadioButton
	Public WithEvents _OptionButton_1 As System.Windows.Forms.RadioButton
	Public WithEvents _OptionButton_0 As System.Windows.Forms.RadioButton
	Public WithEvents FFTgridFrame As System.Windows.Forms.GroupBox
	Public WithEvents DPout As System.Windows.Forms.PictureBox
	Public WithEvents Num3Box As System.Windows.Forms.TextBox
	Public WithEvents Num2Box As System.Windows.Forms.TextBox
	Public WithEvents Arg1Box As System.Windows.Forms.TextBox
	Public WithEvents Arg2Box As System.Windows.Forms.TextBox
	Public WithEvents Arg3Box As System.Windows.Forms.TextBox
	Public WithEvents Parm3Box As System.Windows.Forms.TextBox
	Public WithEvents Parm2Box As System.Windows.Forms.TextBox
	Public WithEvents Parm1Box As System.Windows.Forms.TextBox
	Public WithEvents RayObjZ As System.Windows.Forms.TextBox
	Public WithEvents CloseButton As System.Windows.Forms.Button
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Friend WithEvents Obj4Label As System.Windows.Forms.Label
	Friend WithEvents Obj5Label As System.Windows.Forms.Label
#End Region
	''' <summary>
	''' A VB bound of 5 gives six elements, indexes 0 to 5.
	''' </summary>
	Private CvTemv(5) As Double
	Private ThTemv(5) As Double
	''' <summary>
	''' This is a six by six grid, indexes 0 to 5 on each axis.
	''' </summary>
	Private RnTemv(5, 5) As Double
	''' <summary>
	''' This needs a ReDim before any element is read or written.
	''' </summary>
	Private WaveMap(,) As Double
	Private AmpMap(,) As Double
	Private WaveMapTemp(,) As Double
	Private WorkY() As Double
	Private WorkX() As Double
	Private ExitY(,) As Double
	Private ExitX(,) As Double

	''' <summary>
	''' Each of these four tables holds 6 rows by 22 columns, indexes 0 to 5 and 0 to 21.
	''' </summary>
	Private MtfRS(5, 21) As Double
	Private MtfRM(5, 21) As Double
	Private MtfRMC(5, 21) As Double
	Private MtfRMS(5, 21) As Double
	Private Frequency As Double
	''' <summary>
	''' Every name in this list takes the trailing As, so all eight are Double.
	''' </summary>
	Private RSw, RS, RSC, RSS, RMC, RMS, RM, TotalWgt As Double
	Dim iFrq As Short
	Private Declare Function GetForegroundWindow Lib "user32" () As Long
	Private Declare Function SetActiveWindow Lib "USER32" (ByVal hWnd As Long) As Long
End Class
