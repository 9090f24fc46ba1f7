<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Tansaku
#Region "Windows フォーム デザイナで必要です。"
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームが Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
#End Region

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents MoveStepNbr As System.Windows.Forms.TextBox
    Public WithEvents ExeCute As System.Windows.Forms.Button
    Public WithEvents TansakuCancell As System.Windows.Forms.Button
    Public WithEvents Ztarget As System.Windows.Forms.TextBox
    Public WithEvents BfGiven As System.Windows.Forms.TextBox
    Public WithEvents ObjGiven As System.Windows.Forms.TextBox
    Public WithEvents CompeNbr As System.Windows.Forms.TextBox
    Public WithEvents BariNbr As System.Windows.Forms.TextBox
    Public WithEvents FcsNbr As System.Windows.Forms.TextBox
    Public WithEvents MoveStepLabel As System.Windows.Forms.Label
    Public WithEvents Head As System.Windows.Forms.Label
    Public WithEvents MokuhyoComment As System.Windows.Forms.Label
    Public WithEvents DefocusComment As System.Windows.Forms.Label
    Public WithEvents ObjComment As System.Windows.Forms.Label
    Public WithEvents ZtargetLabel As System.Windows.Forms.Label
    Public WithEvents DefocusLabel As System.Windows.Forms.Label
    Public WithEvents ObjLabel As System.Windows.Forms.Label
    Public WithEvents CompeLabel As System.Windows.Forms.Label
    Public WithEvents BariLabel As System.Windows.Forms.Label
    Public WithEvents FocusLabel As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As HelpProvider
    Friend WithEvents HelpButton As Button
End Class
