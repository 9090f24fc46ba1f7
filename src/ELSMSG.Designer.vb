<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ELSMSG
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ELSMSG))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.DrawP = New System.Windows.Forms.PictureBox
		CType(Me.DrawP, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'DrawP
		'
		Me.DrawP.Location = New System.Drawing.Point(2, 22)
		Me.DrawP.Name = "DrawP"
		Me.DrawP.Size = New System.Drawing.Size(3500, 3500)
		Me.DrawP.TabIndex = 0
		Me.DrawP.TabStop = False
		'
		'ELSMSG
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoScroll = True
		Me.BackColor = System.Drawing.Color.White
		Me.ClientSize = New System.Drawing.Size(592, 468)
		Me.Controls.Add(Me.DrawP)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(100, 100)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ELSMSG"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "MIVIRO"
		Me.TopMost = True
		CType(Me.DrawP, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub
	Friend WithEvents DrawP As System.Windows.Forms.PictureBox
#End Region 
End Class
