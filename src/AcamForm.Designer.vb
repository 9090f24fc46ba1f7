<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AcamForm
    Inherits System.Windows.Forms.Form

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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.AcamGraph = New System.Windows.Forms.PictureBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ShuseiEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.After_Hosei = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShuｓｅｉＩｎｓａｔｕ = New System.Windows.Forms.ToolStripMenuItem()
        Me.BariHosei_Return = New System.Windows.Forms.ToolStripMenuItem()
        Me.HoseiHozon = New System.Windows.Forms.ToolStripMenuItem()
        Me.AstepHyouji = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.AcamGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'AcamGraph
        '
        Me.AcamGraph.Location = New System.Drawing.Point(0, 27)
        Me.AcamGraph.Name = "AcamGraph"
        Me.AcamGraph.Size = New System.Drawing.Size(646, 423)
        Me.AcamGraph.TabIndex = 0
        Me.AcamGraph.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShuseiEnd, Me.After_Hosei, Me.ShuｓｅｉＩｎｓａｔｕ, Me.BariHosei_Return, Me.HoseiHozon, Me.AstepHyouji})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(683, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ShuseiEnd
        '
        Me.ShuseiEnd.Name = "ShuseiEnd"
        Me.ShuseiEnd.Size = New System.Drawing.Size(51, 20)
        Me.ShuseiEnd.Text = "終了"
        '
        'After_Hosei
        '
        Me.After_Hosei.Name = "After_Hosei"
        Me.After_Hosei.Size = New System.Drawing.Size(119, 20)
        Me.After_Hosei.Text = "補正後カム計算"
        '
        'ShuｓｅｉＩｎｓａｔｕ
        '
        Me.ShuｓｅｉＩｎｓａｔｕ.Name = "ShuｓｅｉＩｎｓａｔｕ"
        Me.ShuｓｅｉＩｎｓａｔｕ.Size = New System.Drawing.Size(51, 20)
        Me.ShuｓｅｉＩｎｓａｔｕ.Text = "印刷"
        '
        'BariHosei_Return
        '
        Me.BariHosei_Return.Name = "BariHosei_Return"
        Me.BariHosei_Return.Size = New System.Drawing.Size(141, 20)
        Me.BariHosei_Return.Text = "バリ補正入力へ戻る"
        '
        'HoseiHozon
        '
        Me.HoseiHozon.Name = "HoseiHozon"
        Me.HoseiHozon.Size = New System.Drawing.Size(111, 20)
        Me.HoseiHozon.Text = "補正曲線保存"
        '
        'AstepHyouji
        '
        Me.AstepHyouji.Name = "AstepHyouji"
        Me.AstepHyouji.Size = New System.Drawing.Size(111, 20)
        Me.AstepHyouji.Text = "保存曲線表示"
        '
        'AcamForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(683, 450)
        Me.Controls.Add(Me.AcamGraph)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "AcamForm"
        Me.Text = "バリ補正計算"
        CType(Me.AcamGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AcamGraph As System.Windows.Forms.PictureBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ShuseiEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents After_Hosei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShuｓｅｉＩｎｓａｔｕ As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BariHosei_Return As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HoseiHozon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AstepHyouji As System.Windows.Forms.ToolStripMenuItem

End Class
