<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CamShusei
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents ShuseiCancel As System.Windows.Forms.Button
    Friend WithEvents ShuseiOK As System.Windows.Forms.Button
    Friend WithEvents MstepB As System.Windows.Forms.TextBox
    Friend WithEvents NstepB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CamShusei))
        Me.ShuseiCancel = New System.Windows.Forms.Button()
        Me.ShuseiOK = New System.Windows.Forms.Button()
        Me.MstepB = New System.Windows.Forms.TextBox()
        Me.NstepB = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ShuseiCancel
        '
        Me.ShuseiCancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ShuseiCancel.Location = New System.Drawing.Point(522, 238)
        Me.ShuseiCancel.Name = "ShuseiCancel"
        Me.ShuseiCancel.Size = New System.Drawing.Size(92, 37)
        Me.ShuseiCancel.TabIndex = 0
        Me.ShuseiCancel.Text = "取消"
        Me.ShuseiCancel.UseVisualStyleBackColor = False
        '
        'ShuseiOK
        '
        Me.ShuseiOK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ShuseiOK.Location = New System.Drawing.Point(522, 179)
        Me.ShuseiOK.Name = "ShuseiOK"
        Me.ShuseiOK.Size = New System.Drawing.Size(92, 37)
        Me.ShuseiOK.TabIndex = 1
        Me.ShuseiOK.Text = "OK"
        Me.ShuseiOK.UseVisualStyleBackColor = False
        '
        'MstepB
        '
        Me.MstepB.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MstepB.Location = New System.Drawing.Point(573, 77)
        Me.MstepB.Name = "MstepB"
        Me.MstepB.Size = New System.Drawing.Size(100, 24)
        Me.MstepB.TabIndex = 2
        '
        'NstepB
        '
        Me.NstepB.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NstepB.Location = New System.Drawing.Point(573, 127)
        Me.NstepB.Name = "NstepB"
        Me.NstepB.Size = New System.Drawing.Size(100, 24)
        Me.NstepB.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(434, 84)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 15)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "A点のステップ番号"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(434, 134)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(118, 15)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "A'点のステップ番号"
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(2, 26)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(412, 315)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        '
        'CamShusei
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(720, 357)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.NstepB)
        Me.Controls.Add(Me.MstepB)
        Me.Controls.Add(Me.ShuseiOK)
        Me.Controls.Add(Me.ShuseiCancel)
        Me.Name = "CamShusei"
        Me.Text = "バリ補正入力"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
