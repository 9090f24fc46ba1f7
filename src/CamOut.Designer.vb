<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CamOut
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DrawP = New System.Windows.Forms.PictureBox()
        Me.YsaidaiJissun = New System.Windows.Forms.TextBox()
        Me.NanameBox = New System.Windows.Forms.CheckBox()
        Me.KikaiZahyo = New System.Windows.Forms.CheckBox()
        Me.SugakuZahyo = New System.Windows.Forms.CheckBox()
        Me.UcamStartx = New System.Windows.Forms.TextBox()
        Me.CamHaba = New System.Windows.Forms.TextBox()
        Me.UcamStart = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.Cam_End = New System.Windows.Forms.ToolStripMenuItem()
        Me.CamOut_Print = New System.Windows.Forms.ToolStripMenuItem()
        Me.Cam_Graph = New System.Windows.Forms.ToolStripMenuItem()
        Me.BariHosei = New System.Windows.Forms.ToolStripMenuItem()
        Me.CamData_Shusei = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuHyou = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompeHozon = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuFile = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.DrawP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DrawP
        '
        Me.DrawP.Location = New System.Drawing.Point(0, 27)
        Me.DrawP.Name = "DrawP"
        Me.DrawP.Size = New System.Drawing.Size(863, 513)
        Me.DrawP.TabIndex = 0
        Me.DrawP.TabStop = False
        '
        'YsaidaiJissun
        '
        Me.YsaidaiJissun.Location = New System.Drawing.Point(564, 57)
        Me.YsaidaiJissun.Name = "YsaidaiJissun"
        Me.YsaidaiJissun.Size = New System.Drawing.Size(132, 24)
        Me.YsaidaiJissun.TabIndex = 1
        Me.YsaidaiJissun.Text = "YsaidaiJissun"
        '
        'NanameBox
        '
        Me.NanameBox.AutoSize = True
        Me.NanameBox.Location = New System.Drawing.Point(738, 58)
        Me.NanameBox.Name = "NanameBox"
        Me.NanameBox.Size = New System.Drawing.Size(98, 21)
        Me.NanameBox.TabIndex = 2
        Me.NanameBox.Text = "斜体文字"
        Me.NanameBox.UseVisualStyleBackColor = True
        '
        'KikaiZahyo
        '
        Me.KikaiZahyo.AutoSize = True
        Me.KikaiZahyo.Location = New System.Drawing.Point(738, 31)
        Me.KikaiZahyo.Name = "KikaiZahyo"
        Me.KikaiZahyo.Size = New System.Drawing.Size(115, 21)
        Me.KikaiZahyo.TabIndex = 3
        Me.KikaiZahyo.Text = "機械座標系"
        Me.KikaiZahyo.UseVisualStyleBackColor = True
        '
        'SugakuZahyo
        '
        Me.SugakuZahyo.AutoSize = True
        Me.SugakuZahyo.Location = New System.Drawing.Point(617, 30)
        Me.SugakuZahyo.Name = "SugakuZahyo"
        Me.SugakuZahyo.Size = New System.Drawing.Size(115, 21)
        Me.SugakuZahyo.TabIndex = 4
        Me.SugakuZahyo.Text = "数学座標系"
        Me.SugakuZahyo.UseVisualStyleBackColor = True
        '
        'UcamStartx
        '
        Me.UcamStartx.Location = New System.Drawing.Point(268, 31)
        Me.UcamStartx.Name = "UcamStartx"
        Me.UcamStartx.Size = New System.Drawing.Size(111, 24)
        Me.UcamStartx.TabIndex = 5
        Me.UcamStartx.Text = "Text1"
        '
        'CamHaba
        '
        Me.CamHaba.Location = New System.Drawing.Point(522, 30)
        Me.CamHaba.Name = "CamHaba"
        Me.CamHaba.Size = New System.Drawing.Size(89, 24)
        Me.CamHaba.TabIndex = 6
        Me.CamHaba.Text = "Text2"
        '
        'UcamStart
        '
        Me.UcamStart.Location = New System.Drawing.Point(103, 31)
        Me.UcamStart.Name = "UcamStart"
        Me.UcamStart.Size = New System.Drawing.Size(132, 24)
        Me.UcamStart.TabIndex = 7
        Me.UcamStart.Text = "Text1"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(448, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(110, 17)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Yの最大(実寸)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(448, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 17)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "カム溝幅"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(376, 37)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 17)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "ステップ"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(231, 37)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 17)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "mm"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 17)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "コンペ始点"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Cam_End, Me.CamOut_Print, Me.Cam_Graph, Me.BariHosei, Me.CamData_Shusei, Me.SuHyou, Me.CompeHozon, Me.SuFile})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(866, 24)
        Me.MenuStrip1.TabIndex = 13
        Me.MenuStrip1.Text = "終了"
        '
        'Cam_End
        '
        Me.Cam_End.Name = "Cam_End"
        Me.Cam_End.Size = New System.Drawing.Size(51, 20)
        Me.Cam_End.Text = "終了"
        '
        'CamOut_Print
        '
        Me.CamOut_Print.Name = "CamOut_Print"
        Me.CamOut_Print.Size = New System.Drawing.Size(51, 20)
        Me.CamOut_Print.Text = "印刷"
        '
        'Cam_Graph
        '
        Me.Cam_Graph.Name = "Cam_Graph"
        Me.Cam_Graph.Size = New System.Drawing.Size(53, 20)
        Me.Cam_Graph.Text = "グラフ"
        '
        'BariHosei
        '
        Me.BariHosei.Name = "BariHosei"
        Me.BariHosei.Size = New System.Drawing.Size(73, 20)
        Me.BariHosei.Text = "バリ補正"
        '
        'CamData_Shusei
        '
        Me.CamData_Shusei.Name = "CamData_Shusei"
        Me.CamData_Shusei.Size = New System.Drawing.Size(146, 20)
        Me.CamData_Shusei.Text = "カムデータ入力へ戻る"
        '
        'SuHyou
        '
        Me.SuHyou.Name = "SuHyou"
        Me.SuHyou.Size = New System.Drawing.Size(81, 20)
        Me.SuHyou.Text = "数表表示"
        '
        'CompeHozon
        '
        Me.CompeHozon.Name = "CompeHozon"
        Me.CompeHozon.Size = New System.Drawing.Size(84, 20)
        Me.CompeHozon.Text = "コンペ保存"
        '
        'SuFile
        '
        Me.SuFile.Name = "SuFile"
        Me.SuFile.Size = New System.Drawing.Size(93, 20)
        Me.SuFile.Text = "ファイル出力"
        '
        'CamOut
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(866, 599)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.UcamStart)
        Me.Controls.Add(Me.CamHaba)
        Me.Controls.Add(Me.UcamStartx)
        Me.Controls.Add(Me.SugakuZahyo)
        Me.Controls.Add(Me.KikaiZahyo)
        Me.Controls.Add(Me.NanameBox)
        Me.Controls.Add(Me.YsaidaiJissun)
        Me.Controls.Add(Me.DrawP)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "CamOut"
        Me.Text = "カム計算出力"
        CType(Me.DrawP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DrawP As System.Windows.Forms.PictureBox
    Friend WithEvents YsaidaiJissun As System.Windows.Forms.TextBox
    Friend WithEvents NanameBox As System.Windows.Forms.CheckBox
    Friend WithEvents KikaiZahyo As System.Windows.Forms.CheckBox
    Friend WithEvents SugakuZahyo As System.Windows.Forms.CheckBox
    Friend WithEvents UcamStartx As System.Windows.Forms.TextBox
    Friend WithEvents CamHaba As System.Windows.Forms.TextBox
    Friend WithEvents UcamStart As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents Cam_End As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CamOut_Print As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Cam_Graph As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BariHosei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CamData_Shusei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuHyou As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompeHozon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuFile As System.Windows.Forms.ToolStripMenuItem
End Class
