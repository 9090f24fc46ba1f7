<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Operands
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents OpeRefXBox As System.Windows.Forms.TextBox
    Public WithEvents OpeTgtModeComboBox As System.Windows.Forms.ComboBox
    Public WithEvents OpeNbrBox As System.Windows.Forms.TextBox
    Public WithEvents OpeObjBox As System.Windows.Forms.TextBox
    Public WithEvents CloseButton As System.Windows.Forms.Button
    Public WithEvents ChangeButton As System.Windows.Forms.Button
    Public WithEvents AddButton As System.Windows.Forms.Button
    Public WithEvents DelButton As System.Windows.Forms.Button
    Public WithEvents OpeWeightBox As System.Windows.Forms.TextBox
    Public WithEvents OpeTargetBox As System.Windows.Forms.TextBox
    Public WithEvents jsOpeBox As System.Windows.Forms.TextBox
    Public WithEvents jeOpeBox As System.Windows.Forms.TextBox
    Public WithEvents OpeRefYBox As System.Windows.Forms.TextBox
    Public WithEvents OpeTypComboBox As System.Windows.Forms.ComboBox
    Public WithEvents LabelX As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents OperandMessage As System.Windows.Forms.Label
    Friend WithEvents MnuTemplate As System.Windows.Forms.ToolStripMenuItem
End Class
