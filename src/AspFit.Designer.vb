<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class AspFit
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'このコールは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form1 はコンポーネント一覧をクリーンアップするために Dispose をオーバーライドします。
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
    Public WithEvents IniCalButton As System.Windows.Forms.Button
    Public WithEvents FxVar2 As System.Windows.Forms.TextBox
    Public WithEvents ClipButton As System.Windows.Forms.Button
    Public WithEvents Execute2 As System.Windows.Forms.Button
    Public WithEvents SolCalButton As System.Windows.Forms.Button
    Public WithEvents DataName As System.Windows.Forms.TextBox
    Public WithEvents FuncFullPath As System.Windows.Forms.TextBox
    Public WithEvents FxVar As System.Windows.Forms.TextBox
    Public WithEvents FxName As System.Windows.Forms.TextBox
    Public WithEvents StepE As System.Windows.Forms.TextBox
    Public WithEvents StepS As System.Windows.Forms.TextBox
    Public WithEvents FuncOpenButton As System.Windows.Forms.Button
    Public WithEvents ClearButton As System.Windows.Forms.Button
    Public WithEvents FxBox As System.Windows.Forms.TextBox
    Public WithEvents ChangeButton As System.Windows.Forms.Button
    Public WithEvents SolSaveButton As System.Windows.Forms.Button
    Public WithEvents AspIniPlotButton As System.Windows.Forms.Button
    Public WithEvents FileFullPath As System.Windows.Forms.TextBox
    Public WithEvents RegFileButton As System.Windows.Forms.Button
    Public WithEvents Tojiru As System.Windows.Forms.Button
    Public WithEvents Execute As System.Windows.Forms.Button
    Public WithEvents CheckAll As System.Windows.Forms.CheckBox
	Public WithEvents _Check_1 As System.Windows.Forms.CheckBox
	Public WithEvents _SolKei_1 As System.Windows.Forms.TextBox
	Public WithEvents _IniKei_1 As System.Windows.Forms.TextBox
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents _KeiLabel_1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Floor As System.Windows.Forms.Panel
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
	Public WithEvents Check As Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray
	Public WithEvents IniKei As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents KeiLabel As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents SolKei As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    '変更するには、Windows フォーム デザイナを使用してください。
    'コードエディタを使用して変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AspFit))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.IniCalButton = New System.Windows.Forms.Button
        Me.FxVar2 = New System.Windows.Forms.TextBox
        Me.ClipButton = New System.Windows.Forms.Button
        Me.Execute2 = New System.Windows.Forms.Button
        Me.SolCalButton = New System.Windows.Forms.Button
        Me.DataName = New System.Windows.Forms.TextBox
        Me.FuncFullPath = New System.Windows.Forms.TextBox
        Me.FxVar = New System.Windows.Forms.TextBox
        Me.FxName = New System.Windows.Forms.TextBox
        Me.StepE = New System.Windows.Forms.TextBox
        Me.StepS = New System.Windows.Forms.TextBox
        Me.FuncOpenButton = New System.Windows.Forms.Button
        Me.ClearButton = New System.Windows.Forms.Button
        Me.FxBox = New System.Windows.Forms.TextBox
        Me.ChangeButton = New System.Windows.Forms.Button
        Me.SolSaveButton = New System.Windows.Forms.Button
        Me.AspIniPlotButton = New System.Windows.Forms.Button
        Me.FileFullPath = New System.Windows.Forms.TextBox
        Me.RegFileButton = New System.Windows.Forms.Button
        Me.Tojiru = New System.Windows.Forms.Button
        Me.Execute = New System.Windows.Forms.Button
        Me.Floor = New System.Windows.Forms.Panel
        Me.CheckAll = New System.Windows.Forms.CheckBox
        Me._Check_1 = New System.Windows.Forms.CheckBox
        Me._SolKei_1 = New System.Windows.Forms.TextBox
        Me._IniKei_1 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me._KeiLabel_1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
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
        Me.Check = New Microsoft.VisualBasic.Compatibility.VB6.CheckBoxArray(Me.components)
        Me.IniKei = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.KeiLabel = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.SolKei = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Floor.SuspendLayout()
        CType(Me.Check, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IniKei, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KeiLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SolKei, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'IniCalButton
        '
        Me.IniCalButton.BackColor = System.Drawing.SystemColors.Control
        Me.IniCalButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.IniCalButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.IniCalButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IniCalButton.Location = New System.Drawing.Point(358, 389)
        Me.IniCalButton.Name = "IniCalButton"
        Me.IniCalButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IniCalButton.Size = New System.Drawing.Size(130, 35)
        Me.IniCalButton.TabIndex = 14
        Me.IniCalButton.Text = "初期係数で計算"
        Me.IniCalButton.UseVisualStyleBackColor = False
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
        Me.FxVar2.Location = New System.Drawing.Point(430, 221)
        Me.FxVar2.MaxLength = 0
        Me.FxVar2.Name = "FxVar2"
        Me.FxVar2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FxVar2.Size = New System.Drawing.Size(62, 22)
        Me.FxVar2.TabIndex = 38
        '
        'ClipButton
        '
        Me.ClipButton.BackColor = System.Drawing.SystemColors.Control
        Me.ClipButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ClipButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ClipButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ClipButton.Location = New System.Drawing.Point(360, 549)
        Me.ClipButton.Name = "ClipButton"
        Me.ClipButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ClipButton.Size = New System.Drawing.Size(130, 35)
        Me.ClipButton.TabIndex = 18
        Me.ClipButton.Text = "解係数コピー"
        Me.ClipButton.UseVisualStyleBackColor = False
        '
        'Execute2
        '
        Me.Execute2.BackColor = System.Drawing.SystemColors.Control
        Me.Execute2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Execute2.Font = New System.Drawing.Font("ＭＳ ゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Execute2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Execute2.Location = New System.Drawing.Point(358, 310)
        Me.Execute2.Name = "Execute2"
        Me.Execute2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Execute2.Size = New System.Drawing.Size(130, 35)
        Me.Execute2.TabIndex = 12
        Me.Execute2.Text = "フィッティングII"
        Me.Execute2.UseVisualStyleBackColor = False
        '
        'SolCalButton
        '
        Me.SolCalButton.BackColor = System.Drawing.SystemColors.Control
        Me.SolCalButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SolCalButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SolCalButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SolCalButton.Location = New System.Drawing.Point(358, 428)
        Me.SolCalButton.Name = "SolCalButton"
        Me.SolCalButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SolCalButton.Size = New System.Drawing.Size(132, 35)
        Me.SolCalButton.TabIndex = 15
        Me.SolCalButton.Text = "解係数で計算"
        Me.SolCalButton.UseVisualStyleBackColor = False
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
        Me.DataName.Location = New System.Drawing.Point(140, 40)
        Me.DataName.MaxLength = 0
        Me.DataName.Name = "DataName"
        Me.DataName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataName.Size = New System.Drawing.Size(352, 22)
        Me.DataName.TabIndex = 36
        '
        'FuncFullPath
        '
        Me.FuncFullPath.AcceptsReturn = True
        Me.FuncFullPath.BackColor = System.Drawing.SystemColors.Window
        Me.FuncFullPath.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FuncFullPath.Enabled = False
        Me.FuncFullPath.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FuncFullPath.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FuncFullPath.Location = New System.Drawing.Point(151, 110)
        Me.FuncFullPath.MaxLength = 0
        Me.FuncFullPath.Name = "FuncFullPath"
        Me.FuncFullPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FuncFullPath.Size = New System.Drawing.Size(297, 22)
        Me.FuncFullPath.TabIndex = 35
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
        Me.FxVar.Location = New System.Drawing.Point(360, 221)
        Me.FxVar.MaxLength = 0
        Me.FxVar.Name = "FxVar"
        Me.FxVar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FxVar.Size = New System.Drawing.Size(62, 22)
        Me.FxVar.TabIndex = 6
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
        Me.FxName.Location = New System.Drawing.Point(62, 220)
        Me.FxName.MaxLength = 0
        Me.FxName.Name = "FxName"
        Me.FxName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FxName.Size = New System.Drawing.Size(214, 22)
        Me.FxName.TabIndex = 5
        '
        'StepE
        '
        Me.StepE.AcceptsReturn = True
        Me.StepE.BackColor = System.Drawing.SystemColors.Window
        Me.StepE.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.StepE.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StepE.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StepE.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.StepE.Location = New System.Drawing.Point(344, 70)
        Me.StepE.MaxLength = 0
        Me.StepE.Name = "StepE"
        Me.StepE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StepE.Size = New System.Drawing.Size(61, 22)
        Me.StepE.TabIndex = 4
        '
        'StepS
        '
        Me.StepS.AcceptsReturn = True
        Me.StepS.BackColor = System.Drawing.SystemColors.Window
        Me.StepS.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.StepS.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StepS.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StepS.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.StepS.Location = New System.Drawing.Point(171, 70)
        Me.StepS.MaxLength = 0
        Me.StepS.Name = "StepS"
        Me.StepS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StepS.Size = New System.Drawing.Size(58, 22)
        Me.StepS.TabIndex = 3
        '
        'FuncOpenButton
        '
        Me.FuncOpenButton.BackColor = System.Drawing.SystemColors.Control
        Me.FuncOpenButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.FuncOpenButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FuncOpenButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FuncOpenButton.Location = New System.Drawing.Point(454, 108)
        Me.FuncOpenButton.Name = "FuncOpenButton"
        Me.FuncOpenButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FuncOpenButton.Size = New System.Drawing.Size(34, 30)
        Me.FuncOpenButton.TabIndex = 9
        Me.FuncOpenButton.Text = "..."
        Me.FuncOpenButton.UseVisualStyleBackColor = False
        '
        'ClearButton
        '
        Me.ClearButton.BackColor = System.Drawing.SystemColors.Control
        Me.ClearButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ClearButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ClearButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ClearButton.Location = New System.Drawing.Point(360, 468)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ClearButton.Size = New System.Drawing.Size(130, 35)
        Me.ClearButton.TabIndex = 16
        Me.ClearButton.Text = "係数のクリアー"
        Me.ClearButton.UseVisualStyleBackColor = False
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
        Me.FxBox.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.FxBox.Location = New System.Drawing.Point(65, 141)
        Me.FxBox.MaxLength = 0
        Me.FxBox.Multiline = True
        Me.FxBox.Name = "FxBox"
        Me.FxBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FxBox.Size = New System.Drawing.Size(425, 72)
        Me.FxBox.TabIndex = 7
        '
        'ChangeButton
        '
        Me.ChangeButton.BackColor = System.Drawing.SystemColors.Control
        Me.ChangeButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChangeButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChangeButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChangeButton.Location = New System.Drawing.Point(358, 349)
        Me.ChangeButton.Name = "ChangeButton"
        Me.ChangeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChangeButton.Size = New System.Drawing.Size(130, 35)
        Me.ChangeButton.TabIndex = 13
        Me.ChangeButton.Text = "解を初期値に"
        Me.ChangeButton.UseVisualStyleBackColor = False
        '
        'SolSaveButton
        '
        Me.SolSaveButton.BackColor = System.Drawing.SystemColors.Control
        Me.SolSaveButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.SolSaveButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SolSaveButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SolSaveButton.Location = New System.Drawing.Point(360, 508)
        Me.SolSaveButton.Name = "SolSaveButton"
        Me.SolSaveButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SolSaveButton.Size = New System.Drawing.Size(130, 35)
        Me.SolSaveButton.TabIndex = 17
        Me.SolSaveButton.Text = "解のファイル保存"
        Me.SolSaveButton.UseVisualStyleBackColor = False
        '
        'AspIniPlotButton
        '
        Me.AspIniPlotButton.BackColor = System.Drawing.SystemColors.Control
        Me.AspIniPlotButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.AspIniPlotButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AspIniPlotButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AspIniPlotButton.Location = New System.Drawing.Point(358, 255)
        Me.AspIniPlotButton.Name = "AspIniPlotButton"
        Me.AspIniPlotButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AspIniPlotButton.Size = New System.Drawing.Size(130, 35)
        Me.AspIniPlotButton.TabIndex = 10
        Me.AspIniPlotButton.Text = "初期値確認"
        Me.AspIniPlotButton.UseVisualStyleBackColor = False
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
        Me.FileFullPath.Location = New System.Drawing.Point(194, 10)
        Me.FileFullPath.MaxLength = 0
        Me.FileFullPath.Name = "FileFullPath"
        Me.FileFullPath.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FileFullPath.Size = New System.Drawing.Size(254, 22)
        Me.FileFullPath.TabIndex = 2
        '
        'RegFileButton
        '
        Me.RegFileButton.BackColor = System.Drawing.SystemColors.Control
        Me.RegFileButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.RegFileButton.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RegFileButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RegFileButton.Location = New System.Drawing.Point(453, 8)
        Me.RegFileButton.Name = "RegFileButton"
        Me.RegFileButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RegFileButton.Size = New System.Drawing.Size(34, 31)
        Me.RegFileButton.TabIndex = 8
        Me.RegFileButton.Text = "..."
        Me.RegFileButton.UseVisualStyleBackColor = False
        '
        'Tojiru
        '
        Me.Tojiru.BackColor = System.Drawing.SystemColors.Control
        Me.Tojiru.Cursor = System.Windows.Forms.Cursors.Default
        Me.Tojiru.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Tojiru.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Tojiru.Location = New System.Drawing.Point(360, 592)
        Me.Tojiru.Name = "Tojiru"
        Me.Tojiru.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tojiru.Size = New System.Drawing.Size(130, 35)
        Me.Tojiru.TabIndex = 19
        Me.Tojiru.Text = "閉じる"
        Me.Tojiru.UseVisualStyleBackColor = False
        '
        'Execute
        '
        Me.Execute.BackColor = System.Drawing.SystemColors.Control
        Me.Execute.Cursor = System.Windows.Forms.Cursors.Default
        Me.Execute.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Execute.Location = New System.Drawing.Point(360, 296)
        Me.Execute.Name = "Execute"
        Me.Execute.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Execute.Size = New System.Drawing.Size(130, 35)
        Me.Execute.TabIndex = 11
        Me.Execute.Text = "フィッティングI"
        Me.Execute.UseVisualStyleBackColor = False
        '
        'Floor
        '
        Me.Floor.BackColor = System.Drawing.SystemColors.Window
        Me.Floor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Floor.Controls.Add(Me.CheckAll)
        Me.Floor.Controls.Add(Me._Check_1)
        Me.Floor.Controls.Add(Me._SolKei_1)
        Me.Floor.Controls.Add(Me._IniKei_1)
        Me.Floor.Controls.Add(Me.Label11)
        Me.Floor.Controls.Add(Me.Label8)
        Me.Floor.Controls.Add(Me._KeiLabel_1)
        Me.Floor.Controls.Add(Me.Label2)
        Me.Floor.Cursor = System.Windows.Forms.Cursors.Default
        Me.Floor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Floor.Location = New System.Drawing.Point(0, 250)
        Me.Floor.Name = "Floor"
        Me.Floor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Floor.Size = New System.Drawing.Size(354, 436)
        Me.Floor.TabIndex = 1
        '
        'CheckAll
        '
        Me.CheckAll.BackColor = System.Drawing.SystemColors.Window
        Me.CheckAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckAll.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckAll.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CheckAll.Location = New System.Drawing.Point(197, 20)
        Me.CheckAll.Name = "CheckAll"
        Me.CheckAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckAll.Size = New System.Drawing.Size(52, 21)
        Me.CheckAll.TabIndex = 0
        Me.CheckAll.TabStop = False
        Me.CheckAll.Text = "全"
        Me.CheckAll.UseVisualStyleBackColor = False
        '
        '_Check_1
        '
        Me._Check_1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._Check_1.BackColor = System.Drawing.SystemColors.Window
        Me._Check_1.Checked = True
        Me._Check_1.CheckState = System.Windows.Forms.CheckState.Checked
        Me._Check_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Check_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Check_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Check.SetIndex(Me._Check_1, CType(1, Short))
        Me._Check_1.Location = New System.Drawing.Point(201, 18)
        Me._Check_1.Margin = New System.Windows.Forms.Padding(0)
        Me._Check_1.Name = "_Check_1"
        Me._Check_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Check_1.Size = New System.Drawing.Size(23, 22)
        Me._Check_1.TabIndex = 25
        Me._Check_1.UseVisualStyleBackColor = False
        '
        '_SolKei_1
        '
        Me._SolKei_1.AcceptsReturn = True
        Me._SolKei_1.BackColor = System.Drawing.SystemColors.Window
        Me._SolKei_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._SolKei_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._SolKei_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._SolKei_1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.SolKei.SetIndex(Me._SolKei_1, CType(1, Short))
        Me._SolKei_1.Location = New System.Drawing.Point(224, 40)
        Me._SolKei_1.MaxLength = 0
        Me._SolKei_1.Name = "_SolKei_1"
        Me._SolKei_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._SolKei_1.Size = New System.Drawing.Size(125, 22)
        Me._SolKei_1.TabIndex = 24
        Me._SolKei_1.Text = "0.0"
        '
        '_IniKei_1
        '
        Me._IniKei_1.BackColor = System.Drawing.SystemColors.Window
        Me._IniKei_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._IniKei_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._IniKei_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._IniKei_1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.IniKei.SetIndex(Me._IniKei_1, CType(1, Short))
        Me._IniKei_1.Location = New System.Drawing.Point(80, 40)
        Me._IniKei_1.MaxLength = 0
        Me._IniKei_1.Name = "_IniKei_1"
        Me._IniKei_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._IniKei_1.Size = New System.Drawing.Size(125, 22)
        Me._IniKei_1.TabIndex = 20
        Me._IniKei_1.Text = "0.0"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Window
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label11.Location = New System.Drawing.Point(190, 6)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(112, 15)
        Me.Label11.TabIndex = 27
        Me.Label11.Text = "係数の変数選択"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Window
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label8.Location = New System.Drawing.Point(254, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(57, 17)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "解係数"
        '
        '_KeiLabel_1
        '
        Me._KeiLabel_1.AutoSize = True
        Me._KeiLabel_1.BackColor = System.Drawing.SystemColors.Control
        Me._KeiLabel_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._KeiLabel_1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._KeiLabel_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.KeiLabel.SetIndex(Me._KeiLabel_1, CType(1, Short))
        Me._KeiLabel_1.Location = New System.Drawing.Point(36, 40)
        Me._KeiLabel_1.Name = "_KeiLabel_1"
        Me._KeiLabel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._KeiLabel_1.Size = New System.Drawing.Size(26, 15)
        Me._KeiLabel_1.TabIndex = 22
        Me._KeiLabel_1.Text = "CV"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Window
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(110, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(97, 17)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "初期係数"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Window
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(20, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(114, 22)
        Me.Label7.TabIndex = 37
        Me.Label7.Text = "データ識別名"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Window
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(10, 220)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(94, 22)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "関数名"
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(20, 100)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(470, 1)
        Me.Line1.TabIndex = 39
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Window
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(282, 223)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(72, 22)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "ﾃﾞｰﾀ変数"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(411, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(65, 22)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "ステップ"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Window
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(244, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(106, 22)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "ステップ ～ 第"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(20, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(145, 22)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "フィッティングの範囲： 第"
        '
        'Midashi
        '
        Me.Midashi.BackColor = System.Drawing.SystemColors.Window
        Me.Midashi.Cursor = System.Windows.Forms.Cursors.Default
        Me.Midashi.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Midashi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Midashi.Location = New System.Drawing.Point(10, 110)
        Me.Midashi.Name = "Midashi"
        Me.Midashi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Midashi.Size = New System.Drawing.Size(142, 22)
        Me.Midashi.TabIndex = 29
        Me.Midashi.Text = "近似関数式の選択："
        '
        'FuncLabel
        '
        Me.FuncLabel.AutoSize = True
        Me.FuncLabel.BackColor = System.Drawing.SystemColors.Window
        Me.FuncLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FuncLabel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FuncLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FuncLabel.Location = New System.Drawing.Point(10, 150)
        Me.FuncLabel.Name = "FuncLabel"
        Me.FuncLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FuncLabel.Size = New System.Drawing.Size(49, 15)
        Me.FuncLabel.TabIndex = 28
        Me.FuncLabel.Text = "F( ) ="
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.HighlightText
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(10, 10)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(178, 22)
        Me.Label10.TabIndex = 26
        Me.Label10.Text = "測定データファイルの選択"
        '
        'AspFit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(494, 687)
        Me.Controls.Add(Me.IniCalButton)
        Me.Controls.Add(Me.FxVar2)
        Me.Controls.Add(Me.ClipButton)
        Me.Controls.Add(Me.Execute2)
        Me.Controls.Add(Me.SolCalButton)
        Me.Controls.Add(Me.DataName)
        Me.Controls.Add(Me.FuncFullPath)
        Me.Controls.Add(Me.FxVar)
        Me.Controls.Add(Me.FxName)
        Me.Controls.Add(Me.StepE)
        Me.Controls.Add(Me.StepS)
        Me.Controls.Add(Me.FuncOpenButton)
        Me.Controls.Add(Me.ClearButton)
        Me.Controls.Add(Me.FxBox)
        Me.Controls.Add(Me.ChangeButton)
        Me.Controls.Add(Me.SolSaveButton)
        Me.Controls.Add(Me.AspIniPlotButton)
        Me.Controls.Add(Me.FileFullPath)
        Me.Controls.Add(Me.RegFileButton)
        Me.Controls.Add(Me.Tojiru)
        Me.Controls.Add(Me.Execute)
        Me.Controls.Add(Me.Floor)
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
        Me.MinimumSize = New System.Drawing.Size(500, 720)
        Me.Name = "AspFit"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "関数近似の実行"
        Me.Floor.ResumeLayout(False)
        Me.Floor.PerformLayout()
        CType(Me.Check, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IniKei, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KeiLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SolKei, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
#End Region
End Class
