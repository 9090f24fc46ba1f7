<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class AspFit2
#Region "Windows フォーム デザイナは、このコードを使用して生成されました。"
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
        'Windows フォーム デザイナによって必要です。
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
	Public WithEvents DatClearButton As System.Windows.Forms.Button
	Public WithEvents FunClearButton As System.Windows.Forms.Button
	Public WithEvents SplineExe As System.Windows.Forms.Button
	Public WithEvents FxVar2 As System.Windows.Forms.TextBox
	Public WithEvents SplinePointButton As System.Windows.Forms.Button
	Public WithEvents DataName As System.Windows.Forms.TextBox
	Public WithEvents FuncFullPath As System.Windows.Forms.TextBox
	Public WithEvents FxVar As System.Windows.Forms.TextBox
	Public WithEvents FxName As System.Windows.Forms.TextBox
	Public WithEvents StepE As System.Windows.Forms.TextBox
	Public WithEvents StepS As System.Windows.Forms.TextBox
	Public WithEvents FuncOpenButton As System.Windows.Forms.Button
	Public WithEvents FxBox As System.Windows.Forms.TextBox
	Public WithEvents FileFullPath As System.Windows.Forms.TextBox
	Public WithEvents RegFileButton As System.Windows.Forms.Button
	Public WithEvents Tojiru As System.Windows.Forms.Button
	Public WithEvents Line2 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Line1 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Midashi As System.Windows.Forms.Label
	Public WithEvents FuncLabel As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AspFit2))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DatClearButton = New System.Windows.Forms.Button
        Me.FunClearButton = New System.Windows.Forms.Button
        Me.SplineExe = New System.Windows.Forms.Button
        Me.FxVar2 = New System.Windows.Forms.TextBox
        Me.SplinePointButton = New System.Windows.Forms.Button
        Me.DataName = New System.Windows.Forms.TextBox
        Me.FuncFullPath = New System.Windows.Forms.TextBox
        Me.FxVar = New System.Windows.Forms.TextBox
        Me.FxName = New System.Windows.Forms.TextBox
        Me.StepE = New System.Windows.Forms.TextBox
        Me.StepS = New System.Windows.Forms.TextBox
        Me.FuncOpenButton = New System.Windows.Forms.Button
        Me.FxBox = New System.Windows.Forms.TextBox
        Me.FileFullPath = New System.Windows.Forms.TextBox
        Me.RegFileButton = New System.Windows.Forms.Button
        Me.Tojiru = New System.Windows.Forms.Button
        Me.Line2 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Midashi = New System.Windows.Forms.Label
        Me.FuncLabel = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.SuspendLayout()
        '
        'DatClearButton
        '
        Me.DatClearButton.BackColor = System.Drawing.SystemColors.Control
        Me.DatClearButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatClearButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DatClearButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DatClearButton.Image = CType(resources.GetObject("DatClearButton.Image"), System.Drawing.Image)
        Me.DatClearButton.Location = New System.Drawing.Point(460, 14)
        Me.DatClearButton.Name = "DatClearButton"
        Me.DatClearButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatClearButton.Size = New System.Drawing.Size(29, 33)
        Me.DatClearButton.TabIndex = 24
        Me.DatClearButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DatClearButton.UseVisualStyleBackColor = False
        '
        'FunClearButton
        '
        Me.FunClearButton.BackColor = System.Drawing.SystemColors.Control
        Me.FunClearButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.FunClearButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FunClearButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FunClearButton.Image = CType(resources.GetObject("FunClearButton.Image"), System.Drawing.Image)
        Me.FunClearButton.Location = New System.Drawing.Point(460, 137)
        Me.FunClearButton.Name = "FunClearButton"
        Me.FunClearButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FunClearButton.Size = New System.Drawing.Size(29, 29)
        Me.FunClearButton.TabIndex = 23
        Me.FunClearButton.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.FunClearButton.UseVisualStyleBackColor = False
        '
        'SplineExe
        '
        Me.SplineExe.BackColor = System.Drawing.SystemColors.Control
        Me.SplineExe.Cursor = System.Windows.Forms.Cursors.Default
        Me.SplineExe.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SplineExe.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SplineExe.Location = New System.Drawing.Point(72, 340)
        Me.SplineExe.Name = "SplineExe"
        Me.SplineExe.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SplineExe.Size = New System.Drawing.Size(133, 42)
        Me.SplineExe.TabIndex = 22
        Me.SplineExe.Text = "スプライン補間"
        Me.SplineExe.UseVisualStyleBackColor = False
        '
        'FxVar2
        '
        Me.FxVar2.AcceptsReturn = True
        Me.FxVar2.BackColor = System.Drawing.SystemColors.Window
        Me.FxVar2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FxVar2.Enabled = False
        Me.FxVar2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FxVar2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FxVar2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.FxVar2.Location = New System.Drawing.Point(434, 292)
        Me.FxVar2.MaxLength = 0
        Me.FxVar2.Name = "FxVar2"
        Me.FxVar2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FxVar2.Size = New System.Drawing.Size(50, 22)
        Me.FxVar2.TabIndex = 21
        '
        'SplinePointButton
        '
        Me.SplinePointButton.BackColor = System.Drawing.SystemColors.Control
        Me.SplinePointButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SplinePointButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SplinePointButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SplinePointButton.Location = New System.Drawing.Point(211, 340)
        Me.SplinePointButton.Name = "SplinePointButton"
        Me.SplinePointButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SplinePointButton.Size = New System.Drawing.Size(127, 42)
        Me.SplinePointButton.TabIndex = 8
        Me.SplinePointButton.Text = "任意点 補間"
        Me.SplinePointButton.UseVisualStyleBackColor = False
        '
        'DataName
        '
        Me.DataName.AcceptsReturn = True
        Me.DataName.BackColor = System.Drawing.SystemColors.Window
        Me.DataName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataName.Enabled = False
        Me.DataName.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DataName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataName.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.DataName.Location = New System.Drawing.Point(120, 53)
        Me.DataName.MaxLength = 0
        Me.DataName.Name = "DataName"
        Me.DataName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataName.Size = New System.Drawing.Size(376, 22)
        Me.DataName.TabIndex = 19
        '
        'FuncFullPath
        '
        Me.FuncFullPath.AcceptsReturn = True
        Me.FuncFullPath.BackColor = System.Drawing.SystemColors.Window
        Me.FuncFullPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FuncFullPath.Enabled = False
        Me.FuncFullPath.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FuncFullPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FuncFullPath.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.FuncFullPath.Location = New System.Drawing.Point(139, 136)
        Me.FuncFullPath.MaxLength = 0
        Me.FuncFullPath.Name = "FuncFullPath"
        Me.FuncFullPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FuncFullPath.Size = New System.Drawing.Size(276, 22)
        Me.FuncFullPath.TabIndex = 18
        '
        'FxVar
        '
        Me.FxVar.AcceptsReturn = True
        Me.FxVar.BackColor = System.Drawing.SystemColors.Window
        Me.FxVar.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FxVar.Enabled = False
        Me.FxVar.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FxVar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FxVar.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.FxVar.Location = New System.Drawing.Point(376, 292)
        Me.FxVar.MaxLength = 0
        Me.FxVar.Name = "FxVar"
        Me.FxVar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FxVar.Size = New System.Drawing.Size(47, 22)
        Me.FxVar.TabIndex = 4
        '
        'FxName
        '
        Me.FxName.AcceptsReturn = True
        Me.FxName.BackColor = System.Drawing.SystemColors.Window
        Me.FxName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FxName.Enabled = False
        Me.FxName.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FxName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FxName.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.FxName.Location = New System.Drawing.Point(108, 292)
        Me.FxName.MaxLength = 0
        Me.FxName.Name = "FxName"
        Me.FxName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FxName.Size = New System.Drawing.Size(201, 22)
        Me.FxName.TabIndex = 3
        '
        'StepE
        '
        Me.StepE.AcceptsReturn = True
        Me.StepE.BackColor = System.Drawing.SystemColors.Window
        Me.StepE.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.StepE.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StepE.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StepE.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.StepE.Location = New System.Drawing.Point(346, 87)
        Me.StepE.MaxLength = 0
        Me.StepE.Name = "StepE"
        Me.StepE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StepE.Size = New System.Drawing.Size(56, 22)
        Me.StepE.TabIndex = 2
        '
        'StepS
        '
        Me.StepS.AcceptsReturn = True
        Me.StepS.BackColor = System.Drawing.SystemColors.Window
        Me.StepS.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.StepS.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StepS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StepS.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.StepS.Location = New System.Drawing.Point(190, 87)
        Me.StepS.MaxLength = 0
        Me.StepS.Name = "StepS"
        Me.StepS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StepS.Size = New System.Drawing.Size(55, 22)
        Me.StepS.TabIndex = 1
        '
        'FuncOpenButton
        '
        Me.FuncOpenButton.BackColor = System.Drawing.SystemColors.Control
        Me.FuncOpenButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.FuncOpenButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FuncOpenButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FuncOpenButton.Location = New System.Drawing.Point(421, 135)
        Me.FuncOpenButton.Name = "FuncOpenButton"
        Me.FuncOpenButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FuncOpenButton.Size = New System.Drawing.Size(35, 30)
        Me.FuncOpenButton.TabIndex = 7
        Me.FuncOpenButton.Text = "..."
        Me.FuncOpenButton.UseVisualStyleBackColor = False
        '
        'FxBox
        '
        Me.FxBox.AcceptsReturn = True
        Me.FxBox.BackColor = System.Drawing.SystemColors.Window
        Me.FxBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FxBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FxBox.Enabled = False
        Me.FxBox.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FxBox.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FxBox.Location = New System.Drawing.Point(58, 171)
        Me.FxBox.MaxLength = 0
        Me.FxBox.Multiline = True
        Me.FxBox.Name = "FxBox"
        Me.FxBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FxBox.Size = New System.Drawing.Size(429, 115)
        Me.FxBox.TabIndex = 5
        '
        'FileFullPath
        '
        Me.FileFullPath.AcceptsReturn = True
        Me.FileFullPath.BackColor = System.Drawing.SystemColors.Window
        Me.FileFullPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FileFullPath.Enabled = False
        Me.FileFullPath.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FileFullPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FileFullPath.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.FileFullPath.Location = New System.Drawing.Point(157, 22)
        Me.FileFullPath.MaxLength = 0
        Me.FileFullPath.Name = "FileFullPath"
        Me.FileFullPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FileFullPath.Size = New System.Drawing.Size(258, 22)
        Me.FileFullPath.TabIndex = 0
        '
        'RegFileButton
        '
        Me.RegFileButton.BackColor = System.Drawing.SystemColors.Control
        Me.RegFileButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.RegFileButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RegFileButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RegFileButton.Location = New System.Drawing.Point(421, 16)
        Me.RegFileButton.Name = "RegFileButton"
        Me.RegFileButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RegFileButton.Size = New System.Drawing.Size(35, 31)
        Me.RegFileButton.TabIndex = 6
        Me.RegFileButton.Text = "..."
        Me.RegFileButton.UseVisualStyleBackColor = False
        '
        'Tojiru
        '
        Me.Tojiru.BackColor = System.Drawing.SystemColors.Control
        Me.Tojiru.Cursor = System.Windows.Forms.Cursors.Default
        Me.Tojiru.Font = New System.Drawing.Font("ＭＳ ゴシック", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Tojiru.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Tojiru.Location = New System.Drawing.Point(344, 340)
        Me.Tojiru.Name = "Tojiru"
        Me.Tojiru.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tojiru.Size = New System.Drawing.Size(121, 42)
        Me.Tojiru.TabIndex = 9
        Me.Tojiru.Text = "閉じる"
        Me.Tojiru.UseVisualStyleBackColor = False
        '
        'Line2
        '
        Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line2.Location = New System.Drawing.Point(27, 326)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(470, 1)
        Me.Line2.TabIndex = 25
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Window
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(18, 53)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(109, 22)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "データ識別名"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Window
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(20, 292)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(92, 22)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "関数識別名"
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(20, 119)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(472, 1)
        Me.Line1.TabIndex = 26
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(310, 292)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(72, 22)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "ﾃﾞｰﾀ変数"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(408, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(60, 22)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "ステップ"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(251, 87)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(102, 22)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "ステップ ～ 第"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(45, 87)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(142, 22)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "補間の対象範囲： 第"
        '
        'Midashi
        '
        Me.Midashi.BackColor = System.Drawing.SystemColors.Window
        Me.Midashi.Cursor = System.Windows.Forms.Cursors.Default
        Me.Midashi.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Midashi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Midashi.Location = New System.Drawing.Point(2, 137)
        Me.Midashi.Name = "Midashi"
        Me.Midashi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Midashi.Size = New System.Drawing.Size(143, 22)
        Me.Midashi.TabIndex = 12
        Me.Midashi.Text = "基板関数式の選択："
        '
        'FuncLabel
        '
        Me.FuncLabel.AutoSize = True
        Me.FuncLabel.BackColor = System.Drawing.SystemColors.Window
        Me.FuncLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FuncLabel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FuncLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FuncLabel.Location = New System.Drawing.Point(9, 179)
        Me.FuncLabel.Name = "FuncLabel"
        Me.FuncLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FuncLabel.Size = New System.Drawing.Size(49, 15)
        Me.FuncLabel.TabIndex = 11
        Me.FuncLabel.Text = "F( ) ="
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.HighlightText
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(10, 22)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(153, 22)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "データファイルの選択"
        '
        'AspFit2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(494, 397)
        Me.Controls.Add(Me.DatClearButton)
        Me.Controls.Add(Me.FunClearButton)
        Me.Controls.Add(Me.SplineExe)
        Me.Controls.Add(Me.FxVar2)
        Me.Controls.Add(Me.SplinePointButton)
        Me.Controls.Add(Me.DataName)
        Me.Controls.Add(Me.FuncFullPath)
        Me.Controls.Add(Me.FxVar)
        Me.Controls.Add(Me.FxName)
        Me.Controls.Add(Me.StepE)
        Me.Controls.Add(Me.StepS)
        Me.Controls.Add(Me.FuncOpenButton)
        Me.Controls.Add(Me.FxBox)
        Me.Controls.Add(Me.FileFullPath)
        Me.Controls.Add(Me.RegFileButton)
        Me.Controls.Add(Me.Tojiru)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Midashi)
        Me.Controls.Add(Me.FuncLabel)
        Me.Controls.Add(Me.Label10)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 28)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 430)
        Me.Name = "AspFit2"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "スプライン補間の実行"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
#End Region 
End Class
