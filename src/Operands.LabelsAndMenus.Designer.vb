Partial Class Operands
    Inherits System.Windows.Forms.Form

    Public WithEvents LabelY As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Line3 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents jeCommentLabel As System.Windows.Forms.Label
    Public WithEvents jsCommentLabel As System.Windows.Forms.Label
    Public WithEvents ObjCommentLabel As System.Windows.Forms.Label
    Public WithEvents WeightComment As System.Windows.Forms.Label
    Public WithEvents WeightLabel As System.Windows.Forms.Label
    Public WithEvents TargetLabel As System.Windows.Forms.Label
    Public WithEvents jsLabel As System.Windows.Forms.Label
    Public WithEvents jeLabel As System.Windows.Forms.Label
    Public WithEvents ObjLabel As System.Windows.Forms.Label
    Public WithEvents RefLabel As System.Windows.Forms.Label
    Public WithEvents TypeLabel As System.Windows.Forms.Label
    Public WithEvents MenuClose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuClear As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
