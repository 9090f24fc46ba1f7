Partial Class ParaxialSetup
    Inherits System.Windows.Forms.Form

    Public WithEvents ImageNA As System.Windows.Forms.TextBox
    Public WithEvents EntBeamRad As System.Windows.Forms.TextBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Line3 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents MK2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents MK7 As System.Windows.Forms.Label
    Public WithEvents MK6 As System.Windows.Forms.Label
    Public WithEvents MK5 As System.Windows.Forms.Label
    Public WithEvents MK4 As System.Windows.Forms.Label
    Public WithEvents MK3 As System.Windows.Forms.Label
    Public WithEvents Mk1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Line2 As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents GaussImHeightLabel As System.Windows.Forms.Label
    Public WithEvents ObjectHeightLabel As System.Windows.Forms.Label
    Public WithEvents WorkFnbrLabel As System.Windows.Forms.Label
    Public WithEvents ImageNALabel As System.Windows.Forms.Label
    Public WithEvents SemiFieldAngleLabel As System.Windows.Forms.Label
    Public WithEvents EntBeamRadLabel As System.Windows.Forms.Label
End Class
