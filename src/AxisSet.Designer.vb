<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class AxisSet
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'フォームは dispose をオーバーライドして、コンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents YmaxDefault As System.Windows.Forms.TextBox
    Public WithEvents YminDefault As System.Windows.Forms.TextBox
    Public WithEvents XmaxDefault As System.Windows.Forms.TextBox
    Public WithEvents XminDefault As System.Windows.Forms.TextBox
    Public WithEvents CancelButton_Renamed As System.Windows.Forms.Button
    Public WithEvents OKbutton As System.Windows.Forms.Button
    Public WithEvents YmaxUser As System.Windows.Forms.TextBox
    Public WithEvents YminUser As System.Windows.Forms.TextBox
    Public WithEvents XmaxUser As System.Windows.Forms.TextBox
    Public WithEvents XminUser As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AxisSet))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.YmaxDefault = New System.Windows.Forms.TextBox
        Me.YminDefault = New System.Windows.Forms.TextBox
        Me.XmaxDefault = New System.Windows.Forms.TextBox
        Me.XminDefault = New System.Windows.Forms.TextBox
        Me.CancelButton_Renamed = New System.Windows.Forms.Button
        Me.OKbutton = New System.Windows.Forms.Button
        Me.YmaxUser = New System.Windows.Forms.TextBox
        Me.YminUser = New System.Windows.Forms.TextBox
        Me.XmaxUser = New System.Windows.Forms.TextBox
        Me.XminUser = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'YmaxDefault
        '
        Me.YmaxDefault.AcceptsReturn = True
        Me.YmaxDefault.BackColor = System.Drawing.SystemColors.Window
        Me.YmaxDefault.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.YmaxDefault.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.YmaxDefault.Enabled = False
        Me.YmaxDefault.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.YmaxDefault.ForeColor = System.Drawing.SystemColors.WindowText
        Me.YmaxDefault.Location = New System.Drawing.Point(180, 240)
        Me.YmaxDefault.MaxLength = 0
        Me.YmaxDefault.Name = "YmaxDefault"
        Me.YmaxDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.YmaxDefault.Size = New System.Drawing.Size(142, 15)
        Me.YmaxDefault.TabIndex = 15
        Me.YmaxDefault.TabStop = False
        Me.YmaxDefault.Text = "YmaxDefault"
        '
        'YminDefault
        '
        Me.YminDefault.AcceptsReturn = True
        Me.YminDefault.BackColor = System.Drawing.SystemColors.Window
        Me.YminDefault.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.YminDefault.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.YminDefault.Enabled = False
        Me.YminDefault.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.YminDefault.ForeColor = System.Drawing.SystemColors.WindowText
        Me.YminDefault.Location = New System.Drawing.Point(180, 210)
        Me.YminDefault.MaxLength = 0
        Me.YminDefault.Name = "YminDefault"
        Me.YminDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.YminDefault.Size = New System.Drawing.Size(142, 15)
        Me.YminDefault.TabIndex = 14
        Me.YminDefault.TabStop = False
        Me.YminDefault.Text = "YminDefault"
        '
        'XmaxDefault
        '
        Me.XmaxDefault.AcceptsReturn = True
        Me.XmaxDefault.BackColor = System.Drawing.SystemColors.Window
        Me.XmaxDefault.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.XmaxDefault.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.XmaxDefault.Enabled = False
        Me.XmaxDefault.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.XmaxDefault.ForeColor = System.Drawing.SystemColors.WindowText
        Me.XmaxDefault.Location = New System.Drawing.Point(180, 160)
        Me.XmaxDefault.MaxLength = 0
        Me.XmaxDefault.Name = "XmaxDefault"
        Me.XmaxDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XmaxDefault.Size = New System.Drawing.Size(152, 15)
        Me.XmaxDefault.TabIndex = 13
        Me.XmaxDefault.TabStop = False
        Me.XmaxDefault.Text = "XmaxDefault"
        '
        'XminDefault
        '
        Me.XminDefault.AcceptsReturn = True
        Me.XminDefault.BackColor = System.Drawing.SystemColors.Window
        Me.XminDefault.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.XminDefault.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.XminDefault.Enabled = False
        Me.XminDefault.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.XminDefault.ForeColor = System.Drawing.SystemColors.WindowText
        Me.XminDefault.Location = New System.Drawing.Point(180, 130)
        Me.XminDefault.MaxLength = 0
        Me.XminDefault.Name = "XminDefault"
        Me.XminDefault.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XminDefault.Size = New System.Drawing.Size(152, 15)
        Me.XminDefault.TabIndex = 11
        Me.XminDefault.TabStop = False
        Me.XminDefault.Text = "XminDefault"
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelButton_Renamed.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CancelButton_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelButton_Renamed.Location = New System.Drawing.Point(330, 300)
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelButton_Renamed.Size = New System.Drawing.Size(132, 42)
        Me.CancelButton_Renamed.TabIndex = 6
        Me.CancelButton_Renamed.Text = "キャンセル"
        Me.CancelButton_Renamed.UseVisualStyleBackColor = False
        '
        'OKbutton
        '
        Me.OKbutton.BackColor = System.Drawing.SystemColors.Control
        Me.OKbutton.Cursor = System.Windows.Forms.Cursors.Default
        Me.OKbutton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OKbutton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OKbutton.Location = New System.Drawing.Point(140, 300)
        Me.OKbutton.Name = "OKbutton"
        Me.OKbutton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OKbutton.Size = New System.Drawing.Size(132, 42)
        Me.OKbutton.TabIndex = 5
        Me.OKbutton.Text = "OK"
        Me.OKbutton.UseVisualStyleBackColor = False
        '
        'YmaxUser
        '
        Me.YmaxUser.AcceptsReturn = True
        Me.YmaxUser.BackColor = System.Drawing.SystemColors.Window
        Me.YmaxUser.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.YmaxUser.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.YmaxUser.ForeColor = System.Drawing.SystemColors.WindowText
        Me.YmaxUser.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.YmaxUser.Location = New System.Drawing.Point(340, 240)
        Me.YmaxUser.MaxLength = 0
        Me.YmaxUser.Name = "YmaxUser"
        Me.YmaxUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.YmaxUser.Size = New System.Drawing.Size(212, 24)
        Me.YmaxUser.TabIndex = 4
        Me.YmaxUser.Text = "Text4"
        '
        'YminUser
        '
        Me.YminUser.AcceptsReturn = True
        Me.YminUser.BackColor = System.Drawing.SystemColors.Window
        Me.YminUser.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.YminUser.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.YminUser.ForeColor = System.Drawing.SystemColors.WindowText
        Me.YminUser.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.YminUser.Location = New System.Drawing.Point(340, 200)
        Me.YminUser.MaxLength = 0
        Me.YminUser.Name = "YminUser"
        Me.YminUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.YminUser.Size = New System.Drawing.Size(212, 24)
        Me.YminUser.TabIndex = 3
        Me.YminUser.Text = "Text3"
        '
        'XmaxUser
        '
        Me.XmaxUser.AcceptsReturn = True
        Me.XmaxUser.BackColor = System.Drawing.SystemColors.Window
        Me.XmaxUser.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.XmaxUser.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.XmaxUser.ForeColor = System.Drawing.SystemColors.WindowText
        Me.XmaxUser.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.XmaxUser.Location = New System.Drawing.Point(340, 160)
        Me.XmaxUser.MaxLength = 0
        Me.XmaxUser.Name = "XmaxUser"
        Me.XmaxUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XmaxUser.Size = New System.Drawing.Size(212, 24)
        Me.XmaxUser.TabIndex = 2
        Me.XmaxUser.Text = "Text2"
        '
        'XminUser
        '
        Me.XminUser.AcceptsReturn = True
        Me.XminUser.BackColor = System.Drawing.SystemColors.Window
        Me.XminUser.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.XminUser.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.XminUser.ForeColor = System.Drawing.SystemColors.WindowText
        Me.XminUser.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.XminUser.Location = New System.Drawing.Point(340, 120)
        Me.XminUser.MaxLength = 0
        Me.XminUser.Name = "XminUser"
        Me.XminUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XminUser.Size = New System.Drawing.Size(212, 24)
        Me.XminUser.TabIndex = 1
        Me.XminUser.Text = "Text1"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Window
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label7.Location = New System.Drawing.Point(360, 90)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(152, 22)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "ユーザ指定値"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Window
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label6.Location = New System.Drawing.Point(170, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(152, 22)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "データの最大・最小"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(20, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(532, 32)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "データの最大・最小値を参照して、描画範囲をユーザ指定できます。"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Enabled = False
        Me.Label4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label4.Location = New System.Drawing.Point(20, 240)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(142, 22)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "ｙ軸の最大値"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Enabled = False
        Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label3.Location = New System.Drawing.Point(20, 210)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(142, 32)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "ｙ軸の最小値"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Enabled = False
        Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(20, 160)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(142, 22)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "ｘ軸の最大値"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Enabled = False
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(20, 130)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(142, 22)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "ｘ軸の最小値"
        '
        'AxisSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(585, 383)
        Me.Controls.Add(Me.YmaxDefault)
        Me.Controls.Add(Me.YminDefault)
        Me.Controls.Add(Me.XmaxDefault)
        Me.Controls.Add(Me.XminDefault)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Controls.Add(Me.OKbutton)
        Me.Controls.Add(Me.YmaxUser)
        Me.Controls.Add(Me.YminUser)
        Me.Controls.Add(Me.XmaxUser)
        Me.Controls.Add(Me.XminUser)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(24, 250)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(591, 416)
        Me.Name = "AxisSet"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "グラフの座標軸指定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
