<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class LoadFile
#Region "Windows フォーム デザイナーで生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'この呼び出しは Windows フォーム デザイナーで必要です。
        InitializeComponent()
    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents FileMei As System.Windows.Forms.TextBox
    Public WithEvents FilePattern As System.Windows.Forms.ComboBox
    Public WithEvents Cancell_Button As System.Windows.Forms.Button
    Public WithEvents OK_Button As System.Windows.Forms.Button
    Public WithEvents Dir1 As Microsoft.VisualBasic.Compatibility.VB6.DirListBox
    Public WithEvents File1 As Microsoft.VisualBasic.Compatibility.VB6.FileListBox
    Public WithEvents Drive1 As Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoadFile))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FileMei = New System.Windows.Forms.TextBox
        Me.FilePattern = New System.Windows.Forms.ComboBox
        Me.Cancell_Button = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Dir1 = New Microsoft.VisualBasic.Compatibility.VB6.DirListBox
        Me.File1 = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox
        Me.Drive1 = New Microsoft.VisualBasic.Compatibility.VB6.DriveListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'FileMei
        '
        Me.FileMei.AcceptsReturn = True
        Me.FileMei.BackColor = System.Drawing.SystemColors.Window
        Me.FileMei.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FileMei.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FileMei.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FileMei.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.FileMei.Location = New System.Drawing.Point(270, 40)
        Me.FileMei.MaxLength = 0
        Me.FileMei.Name = "FileMei"
        Me.FileMei.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FileMei.Size = New System.Drawing.Size(377, 22)
        Me.FileMei.TabIndex = 6
        Me.FileMei.Text = "ﾌｧｲﾙ名"
        '
        'FilePattern
        '
        Me.FilePattern.BackColor = System.Drawing.SystemColors.Window
        Me.FilePattern.Cursor = System.Windows.Forms.Cursors.Default
        Me.FilePattern.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FilePattern.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.FilePattern.Location = New System.Drawing.Point(270, 320)
        Me.FilePattern.Name = "FilePattern"
        Me.FilePattern.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FilePattern.Size = New System.Drawing.Size(377, 23)
        Me.FilePattern.TabIndex = 5
        Me.FilePattern.Text = "FilePattern"
        '
        'Cancell_Button
        '
        Me.Cancell_Button.BackColor = System.Drawing.SystemColors.Control
        Me.Cancell_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancell_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancell_Button.Location = New System.Drawing.Point(670, 180)
        Me.Cancell_Button.Name = "Cancell_Button"
        Me.Cancell_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancell_Button.Size = New System.Drawing.Size(142, 62)
        Me.Cancell_Button.TabIndex = 4
        Me.Cancell_Button.Text = "閉じる"
        Me.Cancell_Button.UseVisualStyleBackColor = False
        '
        'OK_Button
        '
        Me.OK_Button.BackColor = System.Drawing.SystemColors.Control
        Me.OK_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OK_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OK_Button.Location = New System.Drawing.Point(670, 100)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OK_Button.Size = New System.Drawing.Size(142, 62)
        Me.OK_Button.TabIndex = 1
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = False
        '
        'Dir1
        '
        Me.Dir1.BackColor = System.Drawing.SystemColors.Window
        Me.Dir1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Dir1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Dir1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Dir1.FormattingEnabled = True
        Me.Dir1.IntegralHeight = False
        Me.Dir1.Location = New System.Drawing.Point(15, 40)
        Me.Dir1.Name = "Dir1"
        Me.Dir1.Size = New System.Drawing.Size(242, 270)
        Me.Dir1.TabIndex = 3
        '
        'File1
        '
        Me.File1.BackColor = System.Drawing.SystemColors.Window
        Me.File1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.File1.Cursor = System.Windows.Forms.Cursors.Default
        Me.File1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.File1.FormattingEnabled = True
        Me.File1.Location = New System.Drawing.Point(270, 100)
        Me.File1.Name = "File1"
        Me.File1.Pattern = "*.txt"
        Me.File1.Size = New System.Drawing.Size(377, 197)
        Me.File1.TabIndex = 0
        '
        'Drive1
        '
        Me.Drive1.BackColor = System.Drawing.SystemColors.Window
        Me.Drive1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Drive1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Drive1.FormattingEnabled = True
        Me.Drive1.Location = New System.Drawing.Point(15, 320)
        Me.Drive1.Name = "Drive1"
        Me.Drive1.Size = New System.Drawing.Size(242, 23)
        Me.Drive1.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(270, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(282, 22)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "マウスクリックでファイル選択"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(270, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(202, 22)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "ファイル名"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(20, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(252, 22)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "マウスクリックでフォルダ選択"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'LoadFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.Cancell_Button
        Me.ClientSize = New System.Drawing.Size(823, 359)
        Me.Controls.Add(Me.FileMei)
        Me.Controls.Add(Me.FilePattern)
        Me.Controls.Add(Me.Cancell_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Dir1)
        Me.Controls.Add(Me.File1)
        Me.Controls.Add(Me.Drive1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(60, 180)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(829, 389)
        Me.Name = "LoadFile"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "ＺＯＯＭファイルの読み込み"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
#End Region
End Class
