Partial Class RayEval1
    Inherits System.Windows.Forms.Form

    Public WithEvents ExeButton As System.Windows.Forms.Button
    Public WithEvents SPDwaveNbrBox As System.Windows.Forms.TextBox
    Public WithEvents RayObjY As System.Windows.Forms.TextBox
    Public WithEvents RayObjX As System.Windows.Forms.TextBox
    Public WithEvents LabelN3 As System.Windows.Forms.Label
    Public WithEvents LabelN2 As System.Windows.Forms.Label
    Public WithEvents LabelA1 As System.Windows.Forms.Label
    Public WithEvents LabelA2 As System.Windows.Forms.Label
    Public WithEvents LabelA3 As System.Windows.Forms.Label
    Public WithEvents LabelP3 As System.Windows.Forms.Label
    Public WithEvents LabelP2 As System.Windows.Forms.Label
    Public WithEvents LabelP1 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents ObjZLabel As System.Windows.Forms.Label
    Public WithEvents WvNbrLabel As System.Windows.Forms.Label
    Public WithEvents ObjYLabel As System.Windows.Forms.Label
    Public WithEvents ObjXLabel As System.Windows.Forms.Label
    Public WithEvents OptionButton As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
    Public WithEvents MenuClose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
End Class
