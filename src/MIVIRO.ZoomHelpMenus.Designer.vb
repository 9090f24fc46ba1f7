Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    Public WithEvents G4TansakuA As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _G4MoveA_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _G4Tansaku_6 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _Menu_Zoom_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _FitMenu_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _SplineFit_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Fitting As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents CFVhelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _LicenseInfo_1 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents UserInfo As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _Version_2 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents _Help_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
