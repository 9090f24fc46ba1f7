<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ParaxialSetup
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents P_ExitPupil As System.Windows.Forms.TextBox
    Public WithEvents P_EntPupil As System.Windows.Forms.TextBox
    Public WithEvents ParaCloseButton As System.Windows.Forms.Button
    Public WithEvents ParaSetButton As System.Windows.Forms.Button
    Public WithEvents P_Snp As System.Windows.Forms.TextBox
    Public WithEvents P_Fnp As System.Windows.Forms.TextBox
    Public WithEvents P_Back As System.Windows.Forms.TextBox
    Public WithEvents P_Obj As System.Windows.Forms.TextBox
    Public WithEvents P_SysMag As System.Windows.Forms.TextBox
    Public WithEvents ObjectNA As System.Windows.Forms.TextBox
    Public WithEvents AstopNbr As System.Windows.Forms.TextBox
    Public WithEvents GaussImHeight As System.Windows.Forms.TextBox
    Public WithEvents ObjectHeight As System.Windows.Forms.TextBox
    Public WithEvents SemiFieldAngle As System.Windows.Forms.TextBox
    Public WithEvents WorkFnbr As System.Windows.Forms.TextBox
    Friend WithEvents HelpButton As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
