Imports Microsoft.VisualBasic.Compatibility
Partial Class MIVIRO
Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		dgvEditTextBox = New System.Windows.Forms.DataGridViewTextBoxEditingControl()
		InitializeComponent()
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	Public WithEvents MagBox As System.Windows.Forms.TextBox
	Public WithEvents LensListButton As System.Windows.Forms.Button
	Public WithEvents FieldBox As System.Windows.Forms.TextBox
	Public WithEvents ApertBox As System.Windows.Forms.TextBox
	Public WithEvents EflBox As System.Windows.Forms.TextBox
	Public WithEvents TraButton As System.Windows.Forms.Button
	Public WithEvents LensDrawButton As System.Windows.Forms.Button
	Public WithEvents EditCut As System.Windows.Forms.Button
	Public WithEvents EditPaste As System.Windows.Forms.Button
	Public WithEvents EditCopy As System.Windows.Forms.Button
	Public WithEvents EditDel As System.Windows.Forms.Button
	Public WithEvents EditIns As System.Windows.Forms.Button
	Public WithEvents EditClose As System.Windows.Forms.Button
	Public WithEvents AspDataName As System.Windows.Forms.TextBox
	Public WithEvents Kakunin As System.Windows.Forms.Button
	Public WithEvents MagLabel As System.Windows.Forms.Label
	Public WithEvents EditorComment As System.Windows.Forms.Label
	Public WithEvents FIELDlabel As System.Windows.Forms.Label
	Public WithEvents APERTlabel As System.Windows.Forms.Label
	Public WithEvents EFLlabel As System.Windows.Forms.Label
	Public WithEvents EditCloseLabel As System.Windows.Forms.Label
	Public WithEvents EditLabel As System.Windows.Forms.Label
	Public WithEvents AspDataLabel As System.Windows.Forms.Label
	Public WithEvents BubunLens As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents Dentaku As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents FitMenu As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents G2tansaku As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents G4MoveA As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents G4Tansaku As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents Help As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents HozonWithNamae As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents InnerFocus As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents KinkyoriHosei As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents LicenseInfo As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents Memocho As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents Menu_End As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents Menu_File As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents Menu_New_Lens As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents Menu_Open_Lens As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents Menu_Wsave As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents Menu_Zoom As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents SplineFit As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents SysDefault As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents Version As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents _Menu_New_Lens_12 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _Menu_Open_Lens_32 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _Menu_Wsave_4 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _HozonWithNamae_5 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents Sep1 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents PrinSet As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _SysDefault_6 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents Sep2 As System.Windows.Forms.ToolStripSeparator
	Public WithEvents _Dentaku_7 As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents _Memocho_8 As System.Windows.Forms.ToolStripMenuItem
End Class
