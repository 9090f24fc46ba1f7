<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class AbeDrawG1
	Inherits System.Windows.Forms.Form
	
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents MnuClose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents CopyGraph As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents GraphScale As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AbeDrawG1))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyGraph = New System.Windows.Forms.ToolStripMenuItem()
        Me.GraphScale = New System.Windows.Forms.ToolStripMenuItem()
        Me.DrawP = New System.Windows.Forms.PictureBox()
        Me.MainMenu1.SuspendLayout()
        CType(Me.DrawP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuClose, Me.CopyGraph, Me.GraphScale})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(1924, 31)
        Me.MainMenu1.TabIndex = 1
        '
        'MnuClose
        '
        Me.MnuClose.Name = "MnuClose"
        Me.MnuClose.Size = New System.Drawing.Size(67, 27)
        Me.MnuClose.Text = "閉じる"
        '
        'CopyGraph
        '
        Me.CopyGraph.Name = "CopyGraph"
        Me.CopyGraph.Size = New System.Drawing.Size(67, 27)
        Me.CopyGraph.Text = "コピー"
        '
        'GraphScale
        '
        Me.GraphScale.Name = "GraphScale"
        Me.GraphScale.Size = New System.Drawing.Size(112, 27)
        Me.GraphScale.Text = "表示スケール"
        '
        'DrawP
        '
        Me.DrawP.Location = New System.Drawing.Point(0, 34)
        Me.DrawP.Name = "DrawP"
        Me.DrawP.Size = New System.Drawing.Size(1942, 1102)
        Me.DrawP.TabIndex = 2
        Me.DrawP.TabStop = False
        '
        'AbeDrawG1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(1924, 1057)
        Me.Controls.Add(Me.DrawP)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 34)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AbeDrawG1"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.DrawP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents DrawP As System.Windows.Forms.PictureBox
End Class
