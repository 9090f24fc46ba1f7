<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class AspFunc
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows フォーム デザイナで必要です。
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
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents VarName2 As System.Windows.Forms.TextBox
    Public WithEvents CheckFunc As System.Windows.Forms.Button
	Public WithEvents FuncName As System.Windows.Forms.TextBox
    Public WithEvents AspFuncCancel As System.Windows.Forms.Button
    Public WithEvents FuncSave As System.Windows.Forms.Button
	Public WithEvents VarName As System.Windows.Forms.TextBox
	Public WithEvents FuncDef As System.Windows.Forms.TextBox
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Line1 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents EditExist As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
    Public WithEvents _EditExist_0 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AspFunc))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.VarName2 = New System.Windows.Forms.TextBox
        Me.CheckFunc = New System.Windows.Forms.Button
        Me.FuncName = New System.Windows.Forms.TextBox
        Me.AspFuncCancel = New System.Windows.Forms.Button
        Me.FuncSave = New System.Windows.Forms.Button
        Me.VarName = New System.Windows.Forms.TextBox
        Me.FuncDef = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.EditExist = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me._EditExist_0 = New System.Windows.Forms.ToolStripMenuItem
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        CType(Me.EditExist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'VarName2
        '
        Me.VarName2.AcceptsReturn = True
        Me.VarName2.BackColor = System.Drawing.SystemColors.Window
        Me.VarName2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VarName2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.VarName2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VarName2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VarName2.Location = New System.Drawing.Point(430, 372)
        Me.VarName2.MaxLength = 0
        Me.VarName2.Name = "VarName2"
        Me.VarName2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VarName2.Size = New System.Drawing.Size(102, 23)
        Me.VarName2.TabIndex = 2
        '
        'CheckFunc
        '
        Me.CheckFunc.BackColor = System.Drawing.SystemColors.Control
        Me.CheckFunc.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckFunc.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckFunc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckFunc.Location = New System.Drawing.Point(290, 454)
        Me.CheckFunc.Name = "CheckFunc"
        Me.CheckFunc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckFunc.Size = New System.Drawing.Size(122, 42)
        Me.CheckFunc.TabIndex = 5
        Me.CheckFunc.Text = "文法チェック"
        Me.CheckFunc.UseVisualStyleBackColor = False
        '
        'FuncName
        '
        Me.FuncName.AcceptsReturn = True
        Me.FuncName.BackColor = System.Drawing.SystemColors.Window
        Me.FuncName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FuncName.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FuncName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FuncName.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.FuncName.Location = New System.Drawing.Point(180, 412)
        Me.FuncName.MaxLength = 0
        Me.FuncName.Name = "FuncName"
        Me.FuncName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FuncName.Size = New System.Drawing.Size(332, 23)
        Me.FuncName.TabIndex = 3
        '
        'AspFuncCancel
        '
        Me.AspFuncCancel.BackColor = System.Drawing.SystemColors.Control
        Me.AspFuncCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.AspFuncCancel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AspFuncCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AspFuncCancel.Location = New System.Drawing.Point(470, 454)
        Me.AspFuncCancel.Name = "AspFuncCancel"
        Me.AspFuncCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AspFuncCancel.Size = New System.Drawing.Size(112, 42)
        Me.AspFuncCancel.TabIndex = 6
        Me.AspFuncCancel.Text = "閉じる"
        Me.AspFuncCancel.UseVisualStyleBackColor = False
        '
        'FuncSave
        '
        Me.FuncSave.BackColor = System.Drawing.SystemColors.Control
        Me.FuncSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.FuncSave.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FuncSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FuncSave.Location = New System.Drawing.Point(110, 454)
        Me.FuncSave.Name = "FuncSave"
        Me.FuncSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FuncSave.Size = New System.Drawing.Size(122, 42)
        Me.FuncSave.TabIndex = 4
        Me.FuncSave.Text = "関数定義の保存"
        Me.FuncSave.UseVisualStyleBackColor = False
        '
        'VarName
        '
        Me.VarName.AcceptsReturn = True
        Me.VarName.BackColor = System.Drawing.SystemColors.Window
        Me.VarName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VarName.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.VarName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VarName.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.VarName.Location = New System.Drawing.Point(310, 372)
        Me.VarName.MaxLength = 0
        Me.VarName.Name = "VarName"
        Me.VarName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VarName.Size = New System.Drawing.Size(102, 23)
        Me.VarName.TabIndex = 1
        '
        'FuncDef
        '
        Me.FuncDef.AcceptsReturn = True
        Me.FuncDef.BackColor = System.Drawing.SystemColors.Window
        Me.FuncDef.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FuncDef.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FuncDef.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FuncDef.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.FuncDef.Location = New System.Drawing.Point(30, 119)
        Me.FuncDef.MaxLength = 0
        Me.FuncDef.Multiline = True
        Me.FuncDef.Name = "FuncDef"
        Me.FuncDef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FuncDef.Size = New System.Drawing.Size(642, 62)
        Me.FuncDef.TabIndex = 0
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Window
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label13.Location = New System.Drawing.Point(30, 73)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(642, 22)
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "［既存関数の呼び出し］メニューで保存ファイルから指定することもできます。"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(40, 191)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(82, 32)
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "記述例："
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Window
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(30, 412)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(142, 22)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "近似関数の識別名："
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(40, 441)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(640, 1)
        Me.Line1.TabIndex = 20
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(100, 191)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(512, 62)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "CV*x^2  / (1 + Sqr(1 - CV^2 * (CC+1) *x^2)) + AD *x^4 + AE *x^ 6 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "+ AF * x^8 + AG * x^" & _
            "10" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Window
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(40, 341)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(612, 22)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "変数名は、アルファベット１または2文字で始まり、続けて1または2文字の数字を付加できる。"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Window
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(190, 311)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(452, 22)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "SQR, SQRT, ABS, FABS, EXP,"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Window
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(190, 291)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(452, 22)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "SIN, COS, TAN, ATN, ATAN, LOG"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Window
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(40, 291)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(162, 22)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "使用可能な算術関数："
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(210, 261)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(152, 22)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "+, -, *, /, ^, **"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(40, 261)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(162, 22)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "使用可能な算術演算子："
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(30, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(102, 22)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "F( )＝"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(30, 372)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(262, 22)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "データを表わす変数名（説明変数名） ："
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label1.Location = New System.Drawing.Point(30, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(352, 22)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "近似関数を半角文字で記述してください。"
        '
        '_EditExist_0
        '
        Me.EditExist.SetIndex(Me._EditExist_0, CType(0, Short))
        Me._EditExist_0.Name = "_EditExist_0"
        Me._EditExist_0.Size = New System.Drawing.Size(157, 27)
        Me._EditExist_0.Text = "既存関数の呼び出し"
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._EditExist_0})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(702, 31)
        Me.MainMenu1.TabIndex = 21
        '
        'AspFunc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(702, 511)
        Me.Controls.Add(Me.VarName2)
        Me.Controls.Add(Me.CheckFunc)
        Me.Controls.Add(Me.FuncName)
        Me.Controls.Add(Me.AspFuncCancel)
        Me.Controls.Add(Me.FuncSave)
        Me.Controls.Add(Me.VarName)
        Me.Controls.Add(Me.FuncDef)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(16, 69)
        Me.Name = "AspFunc"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "近似関数の定義・編集"
        CType(Me.EditExist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
