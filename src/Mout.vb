' Defines Mout as a Windows Forms form, taking its window behavior from Form.
Option Strict Off
Option Explicit On
Friend Class Mout
	Inherits System.Windows.Forms.Form
End Class
