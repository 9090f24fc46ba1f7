<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoadCPO4A
#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Friend WithEvents AgunLastLabel As System.Windows.Forms.Label
    Friend WithEvents Th1 As System.Windows.Forms.TextBox
    Friend WithEvents BariType As System.Windows.Forms.ComboBox
    Friend WithEvents InLabel1 As System.Windows.Forms.Label
    Friend WithEvents InLabel2 As System.Windows.Forms.Label
    Friend WithEvents InStart As System.Windows.Forms.TextBox
    Friend WithEvents InEnd As System.Windows.Forms.TextBox
    Friend WithEvents PreDefocus As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CamDefocus As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Sstep As System.Windows.Forms.TextBox
    Friend WithEvents Estep As System.Windows.Forms.TextBox
    Friend WithEvents CamKaitenkaku As System.Windows.Forms.TextBox
    Friend WithEvents CamGaikei As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents Text2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Nstep As System.Windows.Forms.TextBox
    Friend WithEvents StepDeltaLabel As System.Windows.Forms.Label
    Friend WithEvents Th2 As System.Windows.Forms.TextBox
    Friend WithEvents BgunLastLabel As System.Windows.Forms.Label
    Friend WithEvents Th3 As System.Windows.Forms.TextBox
    Friend WithEvents CgunLastLabel As System.Windows.Forms.Label
    Friend WithEvents GoBariHosei As System.Windows.Forms.Button
    Friend WithEvents Cam_OK As System.Windows.Forms.Button
    Friend WithEvents Cam_Cancel As System.Windows.Forms.Button
    Friend WithEvents DeltaTh1 As System.Windows.Forms.TextBox
    Friend WithEvents CamType As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoadCPO4A))
        Me.AgunLastLabel = New System.Windows.Forms.Label()
        Me.Th1 = New System.Windows.Forms.TextBox()
        Me.BariType = New System.Windows.Forms.ComboBox()
        Me.InLabel1 = New System.Windows.Forms.Label()
        Me.InLabel2 = New System.Windows.Forms.Label()
        Me.InStart = New System.Windows.Forms.TextBox()
        Me.InEnd = New System.Windows.Forms.TextBox()
        Me.PreDefocus = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CamDefocus = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Sstep = New System.Windows.Forms.TextBox()
        Me.Estep = New System.Windows.Forms.TextBox()
        Me.CamKaitenkaku = New System.Windows.Forms.TextBox()
        Me.CamGaikei = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Nstep = New System.Windows.Forms.TextBox()
        Me.StepDeltaLabel = New System.Windows.Forms.Label()
        Me.Th2 = New System.Windows.Forms.TextBox()
        Me.BgunLastLabel = New System.Windows.Forms.Label()
        Me.Th3 = New System.Windows.Forms.TextBox()
        Me.CgunLastLabel = New System.Windows.Forms.Label()
        Me.GoBariHosei = New System.Windows.Forms.Button()
        Me.Cam_OK = New System.Windows.Forms.Button()
        Me.Cam_Cancel = New System.Windows.Forms.Button()
        Me.DeltaTh1 = New System.Windows.Forms.TextBox()
        Me.CamType = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'AgunLastLabel
        '
        Me.AgunLastLabel.AutoSize = True
        Me.AgunLastLabel.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AgunLastLabel.Location = New System.Drawing.Point(58, 48)
        Me.AgunLastLabel.Name = "AgunLastLabel"
        Me.AgunLastLabel.Size = New System.Drawing.Size(135, 17)
        Me.AgunLastLabel.TabIndex = 0
        Me.AgunLastLabel.Text = "A群の最終面番号"
        '
        'Th1
        '
        Me.Th1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Th1.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Th1.Location = New System.Drawing.Point(212, 43)
        Me.Th1.Name = "Th1"
        Me.Th1.Size = New System.Drawing.Size(75, 24)
        Me.Th1.TabIndex = 1
        Me.Th1.Text = "Th1"
        '
        'BariType
        '
        Me.BariType.FormattingEnabled = True
        Me.BariType.Location = New System.Drawing.Point(438, 48)
        Me.BariType.Name = "BariType"
        Me.BariType.Size = New System.Drawing.Size(199, 23)
        Me.BariType.TabIndex = 8
        Me.BariType.Text = "BariType"
        '
        'InLabel1
        '
        Me.InLabel1.AutoSize = True
        Me.InLabel1.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.InLabel1.Location = New System.Drawing.Point(45, 137)
        Me.InLabel1.Name = "InLabel1"
        Me.InLabel1.Size = New System.Drawing.Size(148, 17)
        Me.InLabel1.TabIndex = 3
        Me.InLabel1.Text = "インナーフォーカス群："
        '
        'InLabel2
        '
        Me.InLabel2.AutoSize = True
        Me.InLabel2.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.InLabel2.Location = New System.Drawing.Point(275, 137)
        Me.InLabel2.Name = "InLabel2"
        Me.InLabel2.Size = New System.Drawing.Size(147, 17)
        Me.InLabel2.TabIndex = 4
        Me.InLabel2.Text = "面～　　　　　　　　面"
        '
        'InStart
        '
        Me.InStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InStart.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.InStart.Location = New System.Drawing.Point(199, 134)
        Me.InStart.Name = "InStart"
        Me.InStart.Size = New System.Drawing.Size(75, 24)
        Me.InStart.TabIndex = 33
        '
        'InEnd
        '
        Me.InEnd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InEnd.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.InEnd.Location = New System.Drawing.Point(312, 134)
        Me.InEnd.Name = "InEnd"
        Me.InEnd.Size = New System.Drawing.Size(75, 24)
        Me.InEnd.TabIndex = 35
        '
        'PreDefocus
        '
        Me.PreDefocus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PreDefocus.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.PreDefocus.Location = New System.Drawing.Point(595, 356)
        Me.PreDefocus.Name = "PreDefocus"
        Me.PreDefocus.Size = New System.Drawing.Size(175, 24)
        Me.PreDefocus.TabIndex = 12
        Me.PreDefocus.Text = "PreDefocus"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(435, 331)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(212, 17)
        Me.Label15.TabIndex = 8
        Me.Label15.Text = "直前ステップのフォーカスシフト："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(435, 261)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(154, 17)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "フォーカスシフトの増分"
        '
        'CamDefocus
        '
        Me.CamDefocus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CamDefocus.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CamDefocus.Location = New System.Drawing.Point(595, 258)
        Me.CamDefocus.Name = "CamDefocus"
        Me.CamDefocus.Size = New System.Drawing.Size(175, 24)
        Me.CamDefocus.TabIndex = 11
        Me.CamDefocus.Text = "CamDefocus"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(435, 300)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(123, 17)
        Me.Label16.TabIndex = 11
        Me.Label16.Text = "スタート時のBf＝"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(435, 197)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(134, 17)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "最終ステップ番号："
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(435, 170)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(134, 17)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "開始ステップ番号："
        '
        'Sstep
        '
        Me.Sstep.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Sstep.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Sstep.Location = New System.Drawing.Point(584, 167)
        Me.Sstep.Name = "Sstep"
        Me.Sstep.Size = New System.Drawing.Size(75, 24)
        Me.Sstep.TabIndex = 9
        Me.Sstep.Text = "Sstep"
        '
        'Estep
        '
        Me.Estep.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Estep.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Estep.Location = New System.Drawing.Point(584, 197)
        Me.Estep.Name = "Estep"
        Me.Estep.Size = New System.Drawing.Size(75, 24)
        Me.Estep.TabIndex = 10
        Me.Estep.Text = "Estep"
        '
        'CamKaitenkaku
        '
        Me.CamKaitenkaku.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CamKaitenkaku.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CamKaitenkaku.Location = New System.Drawing.Point(212, 203)
        Me.CamKaitenkaku.Name = "CamKaitenkaku"
        Me.CamKaitenkaku.Size = New System.Drawing.Size(175, 24)
        Me.CamKaitenkaku.TabIndex = 5
        Me.CamKaitenkaku.Text = "CamKaitenkaku"
        '
        'CamGaikei
        '
        Me.CamGaikei.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CamGaikei.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CamGaikei.Location = New System.Drawing.Point(212, 170)
        Me.CamGaikei.Name = "CamGaikei"
        Me.CamGaikei.Size = New System.Drawing.Size(175, 24)
        Me.CamGaikei.TabIndex = 4
        Me.CamGaikei.Text = "CamGaikei"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(45, 210)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(90, 17)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "回転角(度）"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(45, 177)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 17)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "カム外径"
        '
        'Text1
        '
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text1.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Text1.Location = New System.Drawing.Point(212, 249)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(175, 17)
        Me.Text1.TabIndex = 30
        Me.Text1.Text = "Text1"
        '
        'Text2
        '
        Me.Text2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Text2.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Text2.Location = New System.Drawing.Point(212, 279)
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(175, 24)
        Me.Text2.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(45, 249)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 17)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "1-2群間隔の初期値"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(45, 282)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(151, 17)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "1-2群間隔の最大値"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.Location = New System.Drawing.Point(45, 327)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(117, 17)
        Me.Label18.TabIndex = 24
        Me.Label18.Text = "使用ステップ数："
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(168, 327)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(43, 17)
        Me.Label12.TabIndex = 25
        Me.Label12.Text = "-5～"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(324, 327)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(51, 17)
        Me.Label11.TabIndex = 26
        Me.Label11.Text = "～＋5"
        '
        'Nstep
        '
        Me.Nstep.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Nstep.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Nstep.Location = New System.Drawing.Point(212, 324)
        Me.Nstep.Name = "Nstep"
        Me.Nstep.Size = New System.Drawing.Size(106, 24)
        Me.Nstep.TabIndex = 7
        '
        'StepDeltaLabel
        '
        Me.StepDeltaLabel.AutoSize = True
        Me.StepDeltaLabel.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StepDeltaLabel.Location = New System.Drawing.Point(45, 363)
        Me.StepDeltaLabel.Name = "StepDeltaLabel"
        Me.StepDeltaLabel.Size = New System.Drawing.Size(174, 17)
        Me.StepDeltaLabel.TabIndex = 28
        Me.StepDeltaLabel.Text = "A-B間隔の１ステップ値："
        '
        'Th2
        '
        Me.Th2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Th2.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Th2.Location = New System.Drawing.Point(212, 73)
        Me.Th2.Name = "Th2"
        Me.Th2.Size = New System.Drawing.Size(75, 24)
        Me.Th2.TabIndex = 2
        Me.Th2.Text = "Th2"
        '
        'BgunLastLabel
        '
        Me.BgunLastLabel.AutoSize = True
        Me.BgunLastLabel.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BgunLastLabel.Location = New System.Drawing.Point(58, 76)
        Me.BgunLastLabel.Name = "BgunLastLabel"
        Me.BgunLastLabel.Size = New System.Drawing.Size(135, 17)
        Me.BgunLastLabel.TabIndex = 29
        Me.BgunLastLabel.Text = "B群の最終面番号"
        '
        'Th3
        '
        Me.Th3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Th3.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Th3.Location = New System.Drawing.Point(212, 99)
        Me.Th3.Name = "Th3"
        Me.Th3.Size = New System.Drawing.Size(75, 24)
        Me.Th3.TabIndex = 3
        Me.Th3.Text = "Th3"
        '
        'CgunLastLabel
        '
        Me.CgunLastLabel.AutoSize = True
        Me.CgunLastLabel.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CgunLastLabel.Location = New System.Drawing.Point(61, 102)
        Me.CgunLastLabel.Name = "CgunLastLabel"
        Me.CgunLastLabel.Size = New System.Drawing.Size(135, 17)
        Me.CgunLastLabel.TabIndex = 31
        Me.CgunLastLabel.Text = "C群の最終面番号"
        '
        'GoBariHosei
        '
        Me.GoBariHosei.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.GoBariHosei.Location = New System.Drawing.Point(291, 401)
        Me.GoBariHosei.Name = "GoBariHosei"
        Me.GoBariHosei.Size = New System.Drawing.Size(114, 37)
        Me.GoBariHosei.TabIndex = 37
        Me.GoBariHosei.Text = "バリ補正"
        Me.GoBariHosei.UseVisualStyleBackColor = False
        '
        'Cam_OK
        '
        Me.Cam_OK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Cam_OK.Location = New System.Drawing.Point(48, 401)
        Me.Cam_OK.Name = "Cam_OK"
        Me.Cam_OK.Size = New System.Drawing.Size(114, 37)
        Me.Cam_OK.TabIndex = 0
        Me.Cam_OK.Text = "OK"
        Me.Cam_OK.UseVisualStyleBackColor = False
        '
        'Cam_Cancel
        '
        Me.Cam_Cancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Cam_Cancel.Location = New System.Drawing.Point(171, 401)
        Me.Cam_Cancel.Name = "Cam_Cancel"
        Me.Cam_Cancel.Size = New System.Drawing.Size(114, 37)
        Me.Cam_Cancel.TabIndex = 18
        Me.Cam_Cancel.Text = "取消"
        Me.Cam_Cancel.UseVisualStyleBackColor = False
        '
        'DeltaTh1
        '
        Me.DeltaTh1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DeltaTh1.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DeltaTh1.Location = New System.Drawing.Point(225, 360)
        Me.DeltaTh1.Name = "DeltaTh1"
        Me.DeltaTh1.Size = New System.Drawing.Size(162, 17)
        Me.DeltaTh1.TabIndex = 38
        Me.DeltaTh1.Text = "DeltaTh1"
        '
        'CamType
        '
        Me.CamType.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CamType.Location = New System.Drawing.Point(643, 47)
        Me.CamType.Name = "CamType"
        Me.CamType.Size = New System.Drawing.Size(49, 24)
        Me.CamType.TabIndex = 39
        Me.CamType.TabStop = False
        Me.CamType.Text = "0"
        Me.CamType.Visible = False
        '
        'LoadCPO4A
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.CamType)
        Me.Controls.Add(Me.DeltaTh1)
        Me.Controls.Add(Me.Cam_Cancel)
        Me.Controls.Add(Me.Cam_OK)
        Me.Controls.Add(Me.GoBariHosei)
        Me.Controls.Add(Me.Th3)
        Me.Controls.Add(Me.CgunLastLabel)
        Me.Controls.Add(Me.Th2)
        Me.Controls.Add(Me.BgunLastLabel)
        Me.Controls.Add(Me.StepDeltaLabel)
        Me.Controls.Add(Me.Nstep)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.CamGaikei)
        Me.Controls.Add(Me.CamKaitenkaku)
        Me.Controls.Add(Me.Estep)
        Me.Controls.Add(Me.Sstep)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.CamDefocus)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.PreDefocus)
        Me.Controls.Add(Me.InEnd)
        Me.Controls.Add(Me.InStart)
        Me.Controls.Add(Me.InLabel2)
        Me.Controls.Add(Me.InLabel1)
        Me.Controls.Add(Me.BariType)
        Me.Controls.Add(Me.Th1)
        Me.Controls.Add(Me.AgunLastLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "LoadCPO4A"
        Me.Text = "４群カム計算の入力設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region
End Class
