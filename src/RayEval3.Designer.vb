<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RayEval3
#Region "Windows フォーム デザイナによって生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        AddHandler Load, AddressOf RayEval3_Load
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
    Public WithEvents GraphOut As System.Windows.Forms.Button
    Public WithEvents _AxialY_10 As System.Windows.Forms.TextBox
    Public WithEvents _ObjY_10 As System.Windows.Forms.TextBox
    Public WithEvents _AxialY_9 As System.Windows.Forms.TextBox
    Public WithEvents _AxialY_8 As System.Windows.Forms.TextBox
    Public WithEvents _AxialY_7 As System.Windows.Forms.TextBox
    Public WithEvents _AxialY_6 As System.Windows.Forms.TextBox
    Public WithEvents _AxialY_5 As System.Windows.Forms.TextBox
    Public WithEvents _AxialY_4 As System.Windows.Forms.TextBox
    Public WithEvents _AxialY_3 As System.Windows.Forms.TextBox
    Public WithEvents _AxialY_2 As System.Windows.Forms.TextBox
    Public WithEvents _AxialY_1 As System.Windows.Forms.TextBox
    Public WithEvents _AxialY_0 As System.Windows.Forms.TextBox
    Public WithEvents _ObjY_9 As System.Windows.Forms.TextBox
    Public WithEvents _ObjY_8 As System.Windows.Forms.TextBox
    Public WithEvents _ObjY_7 As System.Windows.Forms.TextBox
    Public WithEvents _ObjY_6 As System.Windows.Forms.TextBox
    Public WithEvents _ObjY_5 As System.Windows.Forms.TextBox
    Public WithEvents _ObjY_4 As System.Windows.Forms.TextBox
    Public WithEvents _ObjY_3 As System.Windows.Forms.TextBox
    Public WithEvents _ObjY_2 As System.Windows.Forms.TextBox
    Public WithEvents _ObjY_1 As System.Windows.Forms.TextBox
    Public WithEvents CloseButton As System.Windows.Forms.Button
    Public WithEvents ExeButton As System.Windows.Forms.Button
    Public WithEvents _ObjY_0 As System.Windows.Forms.TextBox
    Public WithEvents Parm1Box As System.Windows.Forms.TextBox
    Public WithEvents _AxialLabel_10 As System.Windows.Forms.Label
    Public WithEvents _AxialLabel_9 As System.Windows.Forms.Label
    Public WithEvents _AxialLabel_8 As System.Windows.Forms.Label
    Public WithEvents _AxialLabel_7 As System.Windows.Forms.Label
    Public WithEvents _AxialLabel_6 As System.Windows.Forms.Label
    Public WithEvents _AxialLabel_5 As System.Windows.Forms.Label
    Public WithEvents _AxialLabel_4 As System.Windows.Forms.Label
    Public WithEvents _AxialLabel_3 As System.Windows.Forms.Label
    Public WithEvents _AxialLabel_2 As System.Windows.Forms.Label
    Public WithEvents _AxialLabel_1 As System.Windows.Forms.Label
    Public WithEvents _AxialLabel_0 As System.Windows.Forms.Label
    Public WithEvents _ObjLabel_10 As System.Windows.Forms.Label
    Public WithEvents _ObjLabel_9 As System.Windows.Forms.Label
    Public WithEvents _ObjLabel_8 As System.Windows.Forms.Label
    Public WithEvents _ObjLabel_7 As System.Windows.Forms.Label
    Public WithEvents _ObjLabel_6 As System.Windows.Forms.Label
    Public WithEvents _ObjLabel_5 As System.Windows.Forms.Label
    Public WithEvents _ObjLabel_4 As System.Windows.Forms.Label
    Public WithEvents _ObjLabel_3 As System.Windows.Forms.Label
    Public WithEvents _ObjLabel_2 As System.Windows.Forms.Label
    Public WithEvents _ObjLabel_1 As System.Windows.Forms.Label
    Public WithEvents _ObjLabel_0 As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents MidashiLabel1 As System.Windows.Forms.Label
    Public WithEvents ObjYLabel As System.Windows.Forms.Label
    Public WithEvents LabelP1 As System.Windows.Forms.Label
    Public WithEvents AxialLabel As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents AxialY As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents ObjLabel As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents ObjY As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
    Public WithEvents MenuClose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Help As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RayEval3))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GraphOut = New System.Windows.Forms.Button
        Me._AxialY_10 = New System.Windows.Forms.TextBox
        Me._ObjY_10 = New System.Windows.Forms.TextBox
        Me._AxialY_9 = New System.Windows.Forms.TextBox
        Me._AxialY_8 = New System.Windows.Forms.TextBox
        Me._AxialY_7 = New System.Windows.Forms.TextBox
        Me._AxialY_6 = New System.Windows.Forms.TextBox
        Me._AxialY_5 = New System.Windows.Forms.TextBox
        Me._AxialY_4 = New System.Windows.Forms.TextBox
        Me._AxialY_3 = New System.Windows.Forms.TextBox
        Me._AxialY_2 = New System.Windows.Forms.TextBox
        Me._AxialY_1 = New System.Windows.Forms.TextBox
        Me._AxialY_0 = New System.Windows.Forms.TextBox
        Me._ObjY_9 = New System.Windows.Forms.TextBox
        Me._ObjY_8 = New System.Windows.Forms.TextBox
        Me._ObjY_7 = New System.Windows.Forms.TextBox
        Me._ObjY_6 = New System.Windows.Forms.TextBox
        Me._ObjY_5 = New System.Windows.Forms.TextBox
        Me._ObjY_4 = New System.Windows.Forms.TextBox
        Me._ObjY_3 = New System.Windows.Forms.TextBox
        Me._ObjY_2 = New System.Windows.Forms.TextBox
        Me._ObjY_1 = New System.Windows.Forms.TextBox
        Me.CloseButton = New System.Windows.Forms.Button
        Me.ExeButton = New System.Windows.Forms.Button
        Me._ObjY_0 = New System.Windows.Forms.TextBox
        Me.Parm1Box = New System.Windows.Forms.TextBox
        Me._AxialLabel_10 = New System.Windows.Forms.Label
        Me._AxialLabel_9 = New System.Windows.Forms.Label
        Me._AxialLabel_8 = New System.Windows.Forms.Label
        Me._AxialLabel_7 = New System.Windows.Forms.Label
        Me._AxialLabel_6 = New System.Windows.Forms.Label
        Me._AxialLabel_5 = New System.Windows.Forms.Label
        Me._AxialLabel_4 = New System.Windows.Forms.Label
        Me._AxialLabel_3 = New System.Windows.Forms.Label
        Me._AxialLabel_2 = New System.Windows.Forms.Label
        Me._AxialLabel_1 = New System.Windows.Forms.Label
        Me._AxialLabel_0 = New System.Windows.Forms.Label
        Me._ObjLabel_10 = New System.Windows.Forms.Label
        Me._ObjLabel_9 = New System.Windows.Forms.Label
        Me._ObjLabel_8 = New System.Windows.Forms.Label
        Me._ObjLabel_7 = New System.Windows.Forms.Label
        Me._ObjLabel_6 = New System.Windows.Forms.Label
        Me._ObjLabel_5 = New System.Windows.Forms.Label
        Me._ObjLabel_4 = New System.Windows.Forms.Label
        Me._ObjLabel_3 = New System.Windows.Forms.Label
        Me._ObjLabel_2 = New System.Windows.Forms.Label
        Me._ObjLabel_1 = New System.Windows.Forms.Label
        Me._ObjLabel_0 = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.MidashiLabel1 = New System.Windows.Forms.Label
        Me.ObjYLabel = New System.Windows.Forms.Label
        Me.LabelP1 = New System.Windows.Forms.Label
        Me.AxialLabel = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.AxialY = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.ObjLabel = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.ObjY = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MenuClose = New System.Windows.Forms.ToolStripMenuItem
        Me.Help = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Label2 = New System.Windows.Forms.Label
        CType(Me.AxialLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxialY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ObjLabel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ObjY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GraphOut
        '
        Me.GraphOut.BackColor = System.Drawing.SystemColors.Control
        Me.GraphOut.Cursor = System.Windows.Forms.Cursors.Default
        Me.GraphOut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GraphOut.Location = New System.Drawing.Point(228, 474)
        Me.GraphOut.Name = "GraphOut"
        Me.GraphOut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GraphOut.Size = New System.Drawing.Size(112, 42)
        Me.GraphOut.TabIndex = 51
        Me.GraphOut.Text = "グラフ出力"
        Me.GraphOut.UseVisualStyleBackColor = False
        '
        '_AxialY_10
        '
        Me._AxialY_10.AcceptsReturn = True
        Me._AxialY_10.BackColor = System.Drawing.SystemColors.Window
        Me._AxialY_10.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._AxialY_10.ForeColor = System.Drawing.SystemColors.WindowText
        Me._AxialY_10.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AxialY.SetIndex(Me._AxialY_10, CType(10, Short))
        Me._AxialY_10.Location = New System.Drawing.Point(245, 434)
        Me._AxialY_10.MaxLength = 0
        Me._AxialY_10.Name = "_AxialY_10"
        Me._AxialY_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialY_10.Size = New System.Drawing.Size(142, 22)
        Me._AxialY_10.TabIndex = 21
        Me._AxialY_10.Text = "AxialY"
        '
        '_ObjY_10
        '
        Me._ObjY_10.AcceptsReturn = True
        Me._ObjY_10.BackColor = System.Drawing.SystemColors.Window
        Me._ObjY_10.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ObjY_10.ForeColor = System.Drawing.SystemColors.WindowText
        Me._ObjY_10.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY.SetIndex(Me._ObjY_10, CType(10, Short))
        Me._ObjY_10.Location = New System.Drawing.Point(45, 434)
        Me._ObjY_10.MaxLength = 0
        Me._ObjY_10.Name = "_ObjY_10"
        Me._ObjY_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjY_10.Size = New System.Drawing.Size(149, 22)
        Me._ObjY_10.TabIndex = 10
        Me._ObjY_10.Text = "ObjY"
        '
        '_AxialY_9
        '
        Me._AxialY_9.AcceptsReturn = True
        Me._AxialY_9.BackColor = System.Drawing.SystemColors.Window
        Me._AxialY_9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._AxialY_9.ForeColor = System.Drawing.SystemColors.WindowText
        Me._AxialY_9.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AxialY.SetIndex(Me._AxialY_9, CType(9, Short))
        Me._AxialY_9.Location = New System.Drawing.Point(245, 404)
        Me._AxialY_9.MaxLength = 0
        Me._AxialY_9.Name = "_AxialY_9"
        Me._AxialY_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialY_9.Size = New System.Drawing.Size(142, 22)
        Me._AxialY_9.TabIndex = 20
        Me._AxialY_9.Text = "AxialY"
        '
        '_AxialY_8
        '
        Me._AxialY_8.AcceptsReturn = True
        Me._AxialY_8.BackColor = System.Drawing.SystemColors.Window
        Me._AxialY_8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._AxialY_8.ForeColor = System.Drawing.SystemColors.WindowText
        Me._AxialY_8.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AxialY.SetIndex(Me._AxialY_8, CType(8, Short))
        Me._AxialY_8.Location = New System.Drawing.Point(245, 374)
        Me._AxialY_8.MaxLength = 0
        Me._AxialY_8.Name = "_AxialY_8"
        Me._AxialY_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialY_8.Size = New System.Drawing.Size(142, 22)
        Me._AxialY_8.TabIndex = 19
        Me._AxialY_8.Text = "AxialY"
        '
        '_AxialY_7
        '
        Me._AxialY_7.AcceptsReturn = True
        Me._AxialY_7.BackColor = System.Drawing.SystemColors.Window
        Me._AxialY_7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._AxialY_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me._AxialY_7.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AxialY.SetIndex(Me._AxialY_7, CType(7, Short))
        Me._AxialY_7.Location = New System.Drawing.Point(245, 344)
        Me._AxialY_7.MaxLength = 0
        Me._AxialY_7.Name = "_AxialY_7"
        Me._AxialY_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialY_7.Size = New System.Drawing.Size(142, 22)
        Me._AxialY_7.TabIndex = 18
        Me._AxialY_7.Text = "AxialY"
        '
        '_AxialY_6
        '
        Me._AxialY_6.AcceptsReturn = True
        Me._AxialY_6.BackColor = System.Drawing.SystemColors.Window
        Me._AxialY_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._AxialY_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._AxialY_6.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AxialY.SetIndex(Me._AxialY_6, CType(6, Short))
        Me._AxialY_6.Location = New System.Drawing.Point(245, 314)
        Me._AxialY_6.MaxLength = 0
        Me._AxialY_6.Name = "_AxialY_6"
        Me._AxialY_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialY_6.Size = New System.Drawing.Size(142, 22)
        Me._AxialY_6.TabIndex = 17
        Me._AxialY_6.Text = "AxialY"
        '
        '_AxialY_5
        '
        Me._AxialY_5.AcceptsReturn = True
        Me._AxialY_5.BackColor = System.Drawing.SystemColors.Window
        Me._AxialY_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._AxialY_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._AxialY_5.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AxialY.SetIndex(Me._AxialY_5, CType(5, Short))
        Me._AxialY_5.Location = New System.Drawing.Point(245, 284)
        Me._AxialY_5.MaxLength = 0
        Me._AxialY_5.Name = "_AxialY_5"
        Me._AxialY_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialY_5.Size = New System.Drawing.Size(142, 22)
        Me._AxialY_5.TabIndex = 16
        Me._AxialY_5.Text = "AxialY"
        '
        '_AxialY_4
        '
        Me._AxialY_4.AcceptsReturn = True
        Me._AxialY_4.BackColor = System.Drawing.SystemColors.Window
        Me._AxialY_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._AxialY_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._AxialY_4.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AxialY.SetIndex(Me._AxialY_4, CType(4, Short))
        Me._AxialY_4.Location = New System.Drawing.Point(245, 254)
        Me._AxialY_4.MaxLength = 0
        Me._AxialY_4.Name = "_AxialY_4"
        Me._AxialY_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialY_4.Size = New System.Drawing.Size(142, 22)
        Me._AxialY_4.TabIndex = 15
        Me._AxialY_4.Text = "AxialY"
        '
        '_AxialY_3
        '
        Me._AxialY_3.AcceptsReturn = True
        Me._AxialY_3.BackColor = System.Drawing.SystemColors.Window
        Me._AxialY_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._AxialY_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._AxialY_3.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AxialY.SetIndex(Me._AxialY_3, CType(3, Short))
        Me._AxialY_3.Location = New System.Drawing.Point(245, 224)
        Me._AxialY_3.MaxLength = 0
        Me._AxialY_3.Name = "_AxialY_3"
        Me._AxialY_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialY_3.Size = New System.Drawing.Size(142, 22)
        Me._AxialY_3.TabIndex = 14
        Me._AxialY_3.Text = "AxialY"
        '
        '_AxialY_2
        '
        Me._AxialY_2.AcceptsReturn = True
        Me._AxialY_2.BackColor = System.Drawing.SystemColors.Window
        Me._AxialY_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._AxialY_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._AxialY_2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AxialY.SetIndex(Me._AxialY_2, CType(2, Short))
        Me._AxialY_2.Location = New System.Drawing.Point(245, 194)
        Me._AxialY_2.MaxLength = 0
        Me._AxialY_2.Name = "_AxialY_2"
        Me._AxialY_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialY_2.Size = New System.Drawing.Size(142, 22)
        Me._AxialY_2.TabIndex = 13
        Me._AxialY_2.Text = "AxialY"
        '
        '_AxialY_1
        '
        Me._AxialY_1.AcceptsReturn = True
        Me._AxialY_1.BackColor = System.Drawing.SystemColors.Window
        Me._AxialY_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._AxialY_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._AxialY_1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AxialY.SetIndex(Me._AxialY_1, CType(1, Short))
        Me._AxialY_1.Location = New System.Drawing.Point(245, 164)
        Me._AxialY_1.MaxLength = 0
        Me._AxialY_1.Name = "_AxialY_1"
        Me._AxialY_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialY_1.Size = New System.Drawing.Size(142, 22)
        Me._AxialY_1.TabIndex = 12
        Me._AxialY_1.Text = "AxialY"
        '
        '_AxialY_0
        '
        Me._AxialY_0.AcceptsReturn = True
        Me._AxialY_0.BackColor = System.Drawing.SystemColors.Window
        Me._AxialY_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._AxialY_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._AxialY_0.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.AxialY.SetIndex(Me._AxialY_0, CType(0, Short))
        Me._AxialY_0.Location = New System.Drawing.Point(245, 134)
        Me._AxialY_0.MaxLength = 0
        Me._AxialY_0.Name = "_AxialY_0"
        Me._AxialY_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialY_0.Size = New System.Drawing.Size(142, 22)
        Me._AxialY_0.TabIndex = 11
        Me._AxialY_0.Text = "AxialY"
        '
        '_ObjY_9
        '
        Me._ObjY_9.AcceptsReturn = True
        Me._ObjY_9.BackColor = System.Drawing.SystemColors.Window
        Me._ObjY_9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ObjY_9.ForeColor = System.Drawing.SystemColors.WindowText
        Me._ObjY_9.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY.SetIndex(Me._ObjY_9, CType(9, Short))
        Me._ObjY_9.Location = New System.Drawing.Point(45, 404)
        Me._ObjY_9.MaxLength = 0
        Me._ObjY_9.Name = "_ObjY_9"
        Me._ObjY_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjY_9.Size = New System.Drawing.Size(149, 22)
        Me._ObjY_9.TabIndex = 9
        Me._ObjY_9.Text = "ObjY"
        '
        '_ObjY_8
        '
        Me._ObjY_8.AcceptsReturn = True
        Me._ObjY_8.BackColor = System.Drawing.SystemColors.Window
        Me._ObjY_8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ObjY_8.ForeColor = System.Drawing.SystemColors.WindowText
        Me._ObjY_8.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY.SetIndex(Me._ObjY_8, CType(8, Short))
        Me._ObjY_8.Location = New System.Drawing.Point(45, 374)
        Me._ObjY_8.MaxLength = 0
        Me._ObjY_8.Name = "_ObjY_8"
        Me._ObjY_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjY_8.Size = New System.Drawing.Size(149, 22)
        Me._ObjY_8.TabIndex = 8
        Me._ObjY_8.Text = "ObjY"
        '
        '_ObjY_7
        '
        Me._ObjY_7.AcceptsReturn = True
        Me._ObjY_7.BackColor = System.Drawing.SystemColors.Window
        Me._ObjY_7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ObjY_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me._ObjY_7.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY.SetIndex(Me._ObjY_7, CType(7, Short))
        Me._ObjY_7.Location = New System.Drawing.Point(45, 344)
        Me._ObjY_7.MaxLength = 0
        Me._ObjY_7.Name = "_ObjY_7"
        Me._ObjY_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjY_7.Size = New System.Drawing.Size(149, 22)
        Me._ObjY_7.TabIndex = 7
        Me._ObjY_7.Text = "ObjY"
        '
        '_ObjY_6
        '
        Me._ObjY_6.AcceptsReturn = True
        Me._ObjY_6.BackColor = System.Drawing.SystemColors.Window
        Me._ObjY_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ObjY_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me._ObjY_6.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY.SetIndex(Me._ObjY_6, CType(6, Short))
        Me._ObjY_6.Location = New System.Drawing.Point(45, 314)
        Me._ObjY_6.MaxLength = 0
        Me._ObjY_6.Name = "_ObjY_6"
        Me._ObjY_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjY_6.Size = New System.Drawing.Size(149, 22)
        Me._ObjY_6.TabIndex = 6
        Me._ObjY_6.Text = "ObjY"
        '
        '_ObjY_5
        '
        Me._ObjY_5.AcceptsReturn = True
        Me._ObjY_5.BackColor = System.Drawing.SystemColors.Window
        Me._ObjY_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ObjY_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._ObjY_5.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY.SetIndex(Me._ObjY_5, CType(5, Short))
        Me._ObjY_5.Location = New System.Drawing.Point(45, 284)
        Me._ObjY_5.MaxLength = 0
        Me._ObjY_5.Name = "_ObjY_5"
        Me._ObjY_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjY_5.Size = New System.Drawing.Size(149, 22)
        Me._ObjY_5.TabIndex = 5
        Me._ObjY_5.Text = "ObjY"
        '
        '_ObjY_4
        '
        Me._ObjY_4.AcceptsReturn = True
        Me._ObjY_4.BackColor = System.Drawing.SystemColors.Window
        Me._ObjY_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ObjY_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._ObjY_4.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY.SetIndex(Me._ObjY_4, CType(4, Short))
        Me._ObjY_4.Location = New System.Drawing.Point(45, 254)
        Me._ObjY_4.MaxLength = 0
        Me._ObjY_4.Name = "_ObjY_4"
        Me._ObjY_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjY_4.Size = New System.Drawing.Size(149, 22)
        Me._ObjY_4.TabIndex = 4
        Me._ObjY_4.Text = "ObjY"
        '
        '_ObjY_3
        '
        Me._ObjY_3.AcceptsReturn = True
        Me._ObjY_3.BackColor = System.Drawing.SystemColors.Window
        Me._ObjY_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ObjY_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._ObjY_3.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY.SetIndex(Me._ObjY_3, CType(3, Short))
        Me._ObjY_3.Location = New System.Drawing.Point(45, 224)
        Me._ObjY_3.MaxLength = 0
        Me._ObjY_3.Name = "_ObjY_3"
        Me._ObjY_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjY_3.Size = New System.Drawing.Size(149, 22)
        Me._ObjY_3.TabIndex = 3
        Me._ObjY_3.Text = "ObjY"
        '
        '_ObjY_2
        '
        Me._ObjY_2.AcceptsReturn = True
        Me._ObjY_2.BackColor = System.Drawing.SystemColors.Window
        Me._ObjY_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ObjY_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._ObjY_2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY.SetIndex(Me._ObjY_2, CType(2, Short))
        Me._ObjY_2.Location = New System.Drawing.Point(45, 194)
        Me._ObjY_2.MaxLength = 0
        Me._ObjY_2.Name = "_ObjY_2"
        Me._ObjY_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjY_2.Size = New System.Drawing.Size(149, 22)
        Me._ObjY_2.TabIndex = 2
        Me._ObjY_2.Text = "ObjY"
        '
        '_ObjY_1
        '
        Me._ObjY_1.AcceptsReturn = True
        Me._ObjY_1.BackColor = System.Drawing.SystemColors.Window
        Me._ObjY_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ObjY_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._ObjY_1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY.SetIndex(Me._ObjY_1, CType(1, Short))
        Me._ObjY_1.Location = New System.Drawing.Point(45, 164)
        Me._ObjY_1.MaxLength = 0
        Me._ObjY_1.Name = "_ObjY_1"
        Me._ObjY_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjY_1.Size = New System.Drawing.Size(149, 22)
        Me._ObjY_1.TabIndex = 1
        Me._ObjY_1.Text = "ObjY"
        '
        'CloseButton
        '
        Me.CloseButton.BackColor = System.Drawing.SystemColors.Control
        Me.CloseButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseButton.Location = New System.Drawing.Point(358, 474)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseButton.Size = New System.Drawing.Size(102, 42)
        Me.CloseButton.TabIndex = 25
        Me.CloseButton.Text = "閉じる"
        Me.CloseButton.UseVisualStyleBackColor = False
        '
        'ExeButton
        '
        Me.ExeButton.BackColor = System.Drawing.SystemColors.Control
        Me.ExeButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExeButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExeButton.Location = New System.Drawing.Point(98, 474)
        Me.ExeButton.Name = "ExeButton"
        Me.ExeButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExeButton.Size = New System.Drawing.Size(112, 42)
        Me.ExeButton.TabIndex = 24
        Me.ExeButton.Text = "数値出力"
        Me.ExeButton.UseVisualStyleBackColor = False
        '
        '_ObjY_0
        '
        Me._ObjY_0.AcceptsReturn = True
        Me._ObjY_0.BackColor = System.Drawing.SystemColors.Window
        Me._ObjY_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._ObjY_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._ObjY_0.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjY.SetIndex(Me._ObjY_0, CType(0, Short))
        Me._ObjY_0.Location = New System.Drawing.Point(45, 134)
        Me._ObjY_0.MaxLength = 0
        Me._ObjY_0.Name = "_ObjY_0"
        Me._ObjY_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjY_0.Size = New System.Drawing.Size(149, 22)
        Me._ObjY_0.TabIndex = 0
        Me._ObjY_0.Text = "ObjY"
        '
        'Parm1Box
        '
        Me.Parm1Box.AcceptsReturn = True
        Me.Parm1Box.BackColor = System.Drawing.SystemColors.Window
        Me.Parm1Box.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Parm1Box.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Parm1Box.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.Parm1Box.Location = New System.Drawing.Point(428, 134)
        Me.Parm1Box.MaxLength = 0
        Me.Parm1Box.Name = "Parm1Box"
        Me.Parm1Box.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Parm1Box.Size = New System.Drawing.Size(142, 22)
        Me.Parm1Box.TabIndex = 23
        Me.Parm1Box.Text = "Parm1box"
        '
        '_AxialLabel_10
        '
        Me._AxialLabel_10.BackColor = System.Drawing.SystemColors.Window
        Me._AxialLabel_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._AxialLabel_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AxialLabel.SetIndex(Me._AxialLabel_10, CType(10, Short))
        Me._AxialLabel_10.Location = New System.Drawing.Point(220, 433)
        Me._AxialLabel_10.Name = "_AxialLabel_10"
        Me._AxialLabel_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialLabel_10.Size = New System.Drawing.Size(31, 22)
        Me._AxialLabel_10.TabIndex = 50
        Me._AxialLabel_10.Text = "11"
        '
        '_AxialLabel_9
        '
        Me._AxialLabel_9.BackColor = System.Drawing.SystemColors.Window
        Me._AxialLabel_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._AxialLabel_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AxialLabel.SetIndex(Me._AxialLabel_9, CType(9, Short))
        Me._AxialLabel_9.Location = New System.Drawing.Point(220, 403)
        Me._AxialLabel_9.Name = "_AxialLabel_9"
        Me._AxialLabel_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialLabel_9.Size = New System.Drawing.Size(31, 22)
        Me._AxialLabel_9.TabIndex = 49
        Me._AxialLabel_9.Text = "10"
        '
        '_AxialLabel_8
        '
        Me._AxialLabel_8.BackColor = System.Drawing.SystemColors.Window
        Me._AxialLabel_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._AxialLabel_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AxialLabel.SetIndex(Me._AxialLabel_8, CType(8, Short))
        Me._AxialLabel_8.Location = New System.Drawing.Point(220, 373)
        Me._AxialLabel_8.Name = "_AxialLabel_8"
        Me._AxialLabel_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialLabel_8.Size = New System.Drawing.Size(22, 22)
        Me._AxialLabel_8.TabIndex = 48
        Me._AxialLabel_8.Text = "9"
        '
        '_AxialLabel_7
        '
        Me._AxialLabel_7.BackColor = System.Drawing.SystemColors.Window
        Me._AxialLabel_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._AxialLabel_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AxialLabel.SetIndex(Me._AxialLabel_7, CType(7, Short))
        Me._AxialLabel_7.Location = New System.Drawing.Point(220, 343)
        Me._AxialLabel_7.Name = "_AxialLabel_7"
        Me._AxialLabel_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialLabel_7.Size = New System.Drawing.Size(22, 22)
        Me._AxialLabel_7.TabIndex = 47
        Me._AxialLabel_7.Text = "8"
        '
        '_AxialLabel_6
        '
        Me._AxialLabel_6.BackColor = System.Drawing.SystemColors.Window
        Me._AxialLabel_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._AxialLabel_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AxialLabel.SetIndex(Me._AxialLabel_6, CType(6, Short))
        Me._AxialLabel_6.Location = New System.Drawing.Point(220, 313)
        Me._AxialLabel_6.Name = "_AxialLabel_6"
        Me._AxialLabel_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialLabel_6.Size = New System.Drawing.Size(22, 22)
        Me._AxialLabel_6.TabIndex = 46
        Me._AxialLabel_6.Text = "7"
        '
        '_AxialLabel_5
        '
        Me._AxialLabel_5.BackColor = System.Drawing.SystemColors.Window
        Me._AxialLabel_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._AxialLabel_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AxialLabel.SetIndex(Me._AxialLabel_5, CType(5, Short))
        Me._AxialLabel_5.Location = New System.Drawing.Point(220, 283)
        Me._AxialLabel_5.Name = "_AxialLabel_5"
        Me._AxialLabel_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialLabel_5.Size = New System.Drawing.Size(22, 22)
        Me._AxialLabel_5.TabIndex = 45
        Me._AxialLabel_5.Text = "6"
        '
        '_AxialLabel_4
        '
        Me._AxialLabel_4.BackColor = System.Drawing.SystemColors.Window
        Me._AxialLabel_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._AxialLabel_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AxialLabel.SetIndex(Me._AxialLabel_4, CType(4, Short))
        Me._AxialLabel_4.Location = New System.Drawing.Point(220, 253)
        Me._AxialLabel_4.Name = "_AxialLabel_4"
        Me._AxialLabel_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialLabel_4.Size = New System.Drawing.Size(22, 22)
        Me._AxialLabel_4.TabIndex = 44
        Me._AxialLabel_4.Text = "5"
        '
        '_AxialLabel_3
        '
        Me._AxialLabel_3.BackColor = System.Drawing.SystemColors.Window
        Me._AxialLabel_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._AxialLabel_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AxialLabel.SetIndex(Me._AxialLabel_3, CType(3, Short))
        Me._AxialLabel_3.Location = New System.Drawing.Point(220, 223)
        Me._AxialLabel_3.Name = "_AxialLabel_3"
        Me._AxialLabel_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialLabel_3.Size = New System.Drawing.Size(22, 22)
        Me._AxialLabel_3.TabIndex = 43
        Me._AxialLabel_3.Text = "4"
        '
        '_AxialLabel_2
        '
        Me._AxialLabel_2.BackColor = System.Drawing.SystemColors.Window
        Me._AxialLabel_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._AxialLabel_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AxialLabel.SetIndex(Me._AxialLabel_2, CType(2, Short))
        Me._AxialLabel_2.Location = New System.Drawing.Point(220, 193)
        Me._AxialLabel_2.Name = "_AxialLabel_2"
        Me._AxialLabel_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialLabel_2.Size = New System.Drawing.Size(22, 22)
        Me._AxialLabel_2.TabIndex = 42
        Me._AxialLabel_2.Text = "3"
        '
        '_AxialLabel_1
        '
        Me._AxialLabel_1.BackColor = System.Drawing.SystemColors.Window
        Me._AxialLabel_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._AxialLabel_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AxialLabel.SetIndex(Me._AxialLabel_1, CType(1, Short))
        Me._AxialLabel_1.Location = New System.Drawing.Point(220, 163)
        Me._AxialLabel_1.Name = "_AxialLabel_1"
        Me._AxialLabel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialLabel_1.Size = New System.Drawing.Size(22, 22)
        Me._AxialLabel_1.TabIndex = 41
        Me._AxialLabel_1.Text = "2"
        '
        '_AxialLabel_0
        '
        Me._AxialLabel_0.BackColor = System.Drawing.SystemColors.Window
        Me._AxialLabel_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._AxialLabel_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AxialLabel.SetIndex(Me._AxialLabel_0, CType(0, Short))
        Me._AxialLabel_0.Location = New System.Drawing.Point(220, 133)
        Me._AxialLabel_0.Name = "_AxialLabel_0"
        Me._AxialLabel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._AxialLabel_0.Size = New System.Drawing.Size(22, 22)
        Me._AxialLabel_0.TabIndex = 40
        Me._AxialLabel_0.Text = "1"
        '
        '_ObjLabel_10
        '
        Me._ObjLabel_10.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjLabel.SetIndex(Me._ObjLabel_10, CType(10, Short))
        Me._ObjLabel_10.Location = New System.Drawing.Point(20, 434)
        Me._ObjLabel_10.Name = "_ObjLabel_10"
        Me._ObjLabel_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_10.Size = New System.Drawing.Size(29, 22)
        Me._ObjLabel_10.TabIndex = 39
        Me._ObjLabel_10.Text = "11"
        '
        '_ObjLabel_9
        '
        Me._ObjLabel_9.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjLabel.SetIndex(Me._ObjLabel_9, CType(9, Short))
        Me._ObjLabel_9.Location = New System.Drawing.Point(20, 404)
        Me._ObjLabel_9.Name = "_ObjLabel_9"
        Me._ObjLabel_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_9.Size = New System.Drawing.Size(29, 22)
        Me._ObjLabel_9.TabIndex = 38
        Me._ObjLabel_9.Text = "10"
        '
        '_ObjLabel_8
        '
        Me._ObjLabel_8.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjLabel.SetIndex(Me._ObjLabel_8, CType(8, Short))
        Me._ObjLabel_8.Location = New System.Drawing.Point(20, 374)
        Me._ObjLabel_8.Name = "_ObjLabel_8"
        Me._ObjLabel_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_8.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_8.TabIndex = 37
        Me._ObjLabel_8.Text = "9"
        '
        '_ObjLabel_7
        '
        Me._ObjLabel_7.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjLabel.SetIndex(Me._ObjLabel_7, CType(7, Short))
        Me._ObjLabel_7.Location = New System.Drawing.Point(20, 344)
        Me._ObjLabel_7.Name = "_ObjLabel_7"
        Me._ObjLabel_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_7.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_7.TabIndex = 36
        Me._ObjLabel_7.Text = "8"
        '
        '_ObjLabel_6
        '
        Me._ObjLabel_6.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjLabel.SetIndex(Me._ObjLabel_6, CType(6, Short))
        Me._ObjLabel_6.Location = New System.Drawing.Point(20, 314)
        Me._ObjLabel_6.Name = "_ObjLabel_6"
        Me._ObjLabel_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_6.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_6.TabIndex = 35
        Me._ObjLabel_6.Text = "7"
        '
        '_ObjLabel_5
        '
        Me._ObjLabel_5.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjLabel.SetIndex(Me._ObjLabel_5, CType(5, Short))
        Me._ObjLabel_5.Location = New System.Drawing.Point(20, 284)
        Me._ObjLabel_5.Name = "_ObjLabel_5"
        Me._ObjLabel_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_5.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_5.TabIndex = 34
        Me._ObjLabel_5.Text = "6"
        '
        '_ObjLabel_4
        '
        Me._ObjLabel_4.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjLabel.SetIndex(Me._ObjLabel_4, CType(4, Short))
        Me._ObjLabel_4.Location = New System.Drawing.Point(20, 254)
        Me._ObjLabel_4.Name = "_ObjLabel_4"
        Me._ObjLabel_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_4.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_4.TabIndex = 33
        Me._ObjLabel_4.Text = "5"
        '
        '_ObjLabel_3
        '
        Me._ObjLabel_3.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjLabel.SetIndex(Me._ObjLabel_3, CType(3, Short))
        Me._ObjLabel_3.Location = New System.Drawing.Point(20, 224)
        Me._ObjLabel_3.Name = "_ObjLabel_3"
        Me._ObjLabel_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_3.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_3.TabIndex = 32
        Me._ObjLabel_3.Text = "4"
        '
        '_ObjLabel_2
        '
        Me._ObjLabel_2.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjLabel.SetIndex(Me._ObjLabel_2, CType(2, Short))
        Me._ObjLabel_2.Location = New System.Drawing.Point(20, 194)
        Me._ObjLabel_2.Name = "_ObjLabel_2"
        Me._ObjLabel_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_2.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_2.TabIndex = 31
        Me._ObjLabel_2.Text = "3"
        '
        '_ObjLabel_1
        '
        Me._ObjLabel_1.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjLabel.SetIndex(Me._ObjLabel_1, CType(1, Short))
        Me._ObjLabel_1.Location = New System.Drawing.Point(20, 164)
        Me._ObjLabel_1.Name = "_ObjLabel_1"
        Me._ObjLabel_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_1.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_1.TabIndex = 30
        Me._ObjLabel_1.Text = "2"
        '
        '_ObjLabel_0
        '
        Me._ObjLabel_0.BackColor = System.Drawing.SystemColors.Window
        Me._ObjLabel_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._ObjLabel_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjLabel.SetIndex(Me._ObjLabel_0, CType(0, Short))
        Me._ObjLabel_0.Location = New System.Drawing.Point(20, 134)
        Me._ObjLabel_0.Name = "_ObjLabel_0"
        Me._ObjLabel_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._ObjLabel_0.Size = New System.Drawing.Size(12, 22)
        Me._ObjLabel_0.TabIndex = 29
        Me._ObjLabel_0.Text = "1"
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(405, 89)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(1, 348)
        Me.Line1.TabIndex = 53
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Window
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(252, 102)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(124, 15)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "軸上光線の入射高"
        '
        'MidashiLabel1
        '
        Me.MidashiLabel1.BackColor = System.Drawing.SystemColors.Window
        Me.MidashiLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.MidashiLabel1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.6!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MidashiLabel1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MidashiLabel1.Location = New System.Drawing.Point(13, 39)
        Me.MidashiLabel1.Name = "MidashiLabel1"
        Me.MidashiLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MidashiLabel1.Size = New System.Drawing.Size(572, 40)
        Me.MidashiLabel1.TabIndex = 27
        Me.MidashiLabel1.Text = "物体高は視野定義の比率、軸上光線高は開口定義の比率で指定してください。"
        '
        'ObjYLabel
        '
        Me.ObjYLabel.AutoSize = True
        Me.ObjYLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ObjYLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ObjYLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ObjYLabel.Location = New System.Drawing.Point(54, 114)
        Me.ObjYLabel.Name = "ObjYLabel"
        Me.ObjYLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjYLabel.Size = New System.Drawing.Size(61, 15)
        Me.ObjYLabel.TabIndex = 26
        Me.ObjYLabel.Text = "Y物体高"
        '
        'LabelP1
        '
        Me.LabelP1.BackColor = System.Drawing.SystemColors.Window
        Me.LabelP1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelP1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelP1.Location = New System.Drawing.Point(428, 114)
        Me.LabelP1.Name = "LabelP1"
        Me.LabelP1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelP1.Size = New System.Drawing.Size(122, 22)
        Me.LabelP1.TabIndex = 22
        Me.LabelP1.Text = "デフォーカス量"
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuClose, Me.Help})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(597, 24)
        Me.MainMenu1.TabIndex = 54
        '
        'MenuClose
        '
        Me.MenuClose.Name = "MenuClose"
        Me.MenuClose.Size = New System.Drawing.Size(56, 20)
        Me.MenuClose.Text = "閉じる"
        '
        'Help
        '
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(54, 20)
        Me.Help.Text = "ヘルプ"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Label2.Location = New System.Drawing.Point(207, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(1, 348)
        Me.Label2.TabIndex = 55
        '
        'RayEval3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(597, 520)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GraphOut)
        Me.Controls.Add(Me._AxialY_10)
        Me.Controls.Add(Me._ObjY_10)
        Me.Controls.Add(Me._AxialY_9)
        Me.Controls.Add(Me._AxialY_8)
        Me.Controls.Add(Me._AxialY_7)
        Me.Controls.Add(Me._AxialY_6)
        Me.Controls.Add(Me._AxialY_5)
        Me.Controls.Add(Me._AxialY_4)
        Me.Controls.Add(Me._AxialY_3)
        Me.Controls.Add(Me._AxialY_2)
        Me.Controls.Add(Me._AxialY_1)
        Me.Controls.Add(Me._AxialY_0)
        Me.Controls.Add(Me._ObjY_9)
        Me.Controls.Add(Me._ObjY_8)
        Me.Controls.Add(Me._ObjY_7)
        Me.Controls.Add(Me._ObjY_6)
        Me.Controls.Add(Me._ObjY_5)
        Me.Controls.Add(Me._ObjY_4)
        Me.Controls.Add(Me._ObjY_3)
        Me.Controls.Add(Me._ObjY_2)
        Me.Controls.Add(Me._ObjY_1)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ExeButton)
        Me.Controls.Add(Me._ObjY_0)
        Me.Controls.Add(Me.Parm1Box)
        Me.Controls.Add(Me._AxialLabel_10)
        Me.Controls.Add(Me._AxialLabel_9)
        Me.Controls.Add(Me._AxialLabel_8)
        Me.Controls.Add(Me._AxialLabel_7)
        Me.Controls.Add(Me._AxialLabel_6)
        Me.Controls.Add(Me._AxialLabel_5)
        Me.Controls.Add(Me._AxialLabel_4)
        Me.Controls.Add(Me._AxialLabel_3)
        Me.Controls.Add(Me._AxialLabel_2)
        Me.Controls.Add(Me._AxialLabel_1)
        Me.Controls.Add(Me._AxialLabel_0)
        Me.Controls.Add(Me._ObjLabel_10)
        Me.Controls.Add(Me._ObjLabel_9)
        Me.Controls.Add(Me._ObjLabel_8)
        Me.Controls.Add(Me._ObjLabel_7)
        Me.Controls.Add(Me._ObjLabel_6)
        Me.Controls.Add(Me._ObjLabel_5)
        Me.Controls.Add(Me._ObjLabel_4)
        Me.Controls.Add(Me._ObjLabel_3)
        Me.Controls.Add(Me._ObjLabel_2)
        Me.Controls.Add(Me._ObjLabel_1)
        Me.Controls.Add(Me._ObjLabel_0)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MidashiLabel1)
        Me.Controls.Add(Me.ObjYLabel)
        Me.Controls.Add(Me.LabelP1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(10, 63)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(603, 542)
        Me.Name = "RayEval3"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "縦収差計算の指定"
        CType(Me.AxialLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxialY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ObjLabel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ObjY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents Label2 As System.Windows.Forms.Label
#End Region
End Class
