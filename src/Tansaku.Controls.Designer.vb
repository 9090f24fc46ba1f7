Partial Class Tansaku
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
    'Windows フォーム デザイナで必要です。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Tansaku))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.MoveStepNbr = New System.Windows.Forms.TextBox
        Me.ExeCute = New System.Windows.Forms.Button
        Me.TansakuCancell = New System.Windows.Forms.Button
        Me.Ztarget = New System.Windows.Forms.TextBox
        Me.BfGiven = New System.Windows.Forms.TextBox
        Me.ObjGiven = New System.Windows.Forms.TextBox
        Me.CompeNbr = New System.Windows.Forms.TextBox
        Me.BariNbr = New System.Windows.Forms.TextBox
        Me.FcsNbr = New System.Windows.Forms.TextBox
        Me.MoveStepLabel = New System.Windows.Forms.Label
        Me.Head = New System.Windows.Forms.Label
        Me.MokuhyoComment = New System.Windows.Forms.Label
        Me.DefocusComment = New System.Windows.Forms.Label
        Me.ObjComment = New System.Windows.Forms.Label
        Me.ZtargetLabel = New System.Windows.Forms.Label
        Me.DefocusLabel = New System.Windows.Forms.Label
        Me.ObjLabel = New System.Windows.Forms.Label
        Me.CompeLabel = New System.Windows.Forms.Label
        Me.BariLabel = New System.Windows.Forms.Label
        Me.FocusLabel = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.MemoryHozon = New System.Windows.Forms.Button
        Me.MemoryHyouji = New System.Windows.Forms.Button
        Me.MemoShokika = New System.Windows.Forms.Button
        Me.UpdateTh = New System.Windows.Forms.Button
        Me.Kekka = New System.Windows.Forms.PictureBox
        Me.HelpButton = New System.Windows.Forms.Button
        CType(Me.Kekka, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MoveStepNbr
        '
        Me.MoveStepNbr.AcceptsReturn = True
        Me.MoveStepNbr.BackColor = System.Drawing.SystemColors.Window
        Me.MoveStepNbr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MoveStepNbr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MoveStepNbr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MoveStepNbr.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.MoveStepNbr.Location = New System.Drawing.Point(300, 270)
        Me.MoveStepNbr.MaxLength = 0
        Me.MoveStepNbr.Name = "MoveStepNbr"
        Me.MoveStepNbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MoveStepNbr.Size = New System.Drawing.Size(72, 23)
        Me.MoveStepNbr.TabIndex = 7
        Me.MoveStepNbr.Visible = False
        '
        'ExeCute
        '
        Me.ExeCute.BackColor = System.Drawing.SystemColors.Control
        Me.ExeCute.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExeCute.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ExeCute.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExeCute.Location = New System.Drawing.Point(660, 185)
        Me.ExeCute.Name = "ExeCute"
        Me.ExeCute.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExeCute.Size = New System.Drawing.Size(112, 32)
        Me.ExeCute.TabIndex = 8
        Me.ExeCute.Text = "実  行"
        Me.ExeCute.UseVisualStyleBackColor = False
        '
        'TansakuCancell
        '
        Me.TansakuCancell.BackColor = System.Drawing.SystemColors.Control
        Me.TansakuCancell.Cursor = System.Windows.Forms.Cursors.Default
        Me.TansakuCancell.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TansakuCancell.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TansakuCancell.Location = New System.Drawing.Point(660, 227)
        Me.TansakuCancell.Name = "TansakuCancell"
        Me.TansakuCancell.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TansakuCancell.Size = New System.Drawing.Size(112, 32)
        Me.TansakuCancell.TabIndex = 9
        Me.TansakuCancell.Text = "閉じる"
        Me.TansakuCancell.UseVisualStyleBackColor = False
        '
        'Ztarget
        '
        Me.Ztarget.AcceptsReturn = True
        Me.Ztarget.BackColor = System.Drawing.SystemColors.Window
        Me.Ztarget.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Ztarget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Ztarget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ztarget.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.Ztarget.Location = New System.Drawing.Point(300, 265)
        Me.Ztarget.MaxLength = 0
        Me.Ztarget.Name = "Ztarget"
        Me.Ztarget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ztarget.Size = New System.Drawing.Size(152, 23)
        Me.Ztarget.TabIndex = 6
        '
        'BfGiven
        '
        Me.BfGiven.AcceptsReturn = True
        Me.BfGiven.BackColor = System.Drawing.SystemColors.Window
        Me.BfGiven.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BfGiven.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BfGiven.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BfGiven.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.BfGiven.Location = New System.Drawing.Point(300, 233)
        Me.BfGiven.MaxLength = 0
        Me.BfGiven.Name = "BfGiven"
        Me.BfGiven.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BfGiven.Size = New System.Drawing.Size(152, 23)
        Me.BfGiven.TabIndex = 5
        Me.BfGiven.Text = " "
        '
        'ObjGiven
        '
        Me.ObjGiven.AcceptsReturn = True
        Me.ObjGiven.BackColor = System.Drawing.SystemColors.Window
        Me.ObjGiven.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ObjGiven.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ObjGiven.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ObjGiven.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjGiven.Location = New System.Drawing.Point(300, 196)
        Me.ObjGiven.MaxLength = 0
        Me.ObjGiven.Name = "ObjGiven"
        Me.ObjGiven.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjGiven.Size = New System.Drawing.Size(152, 23)
        Me.ObjGiven.TabIndex = 4
        Me.ObjGiven.Text = " "
        Me.ObjGiven.Visible = False
        '
        'CompeNbr
        '
        Me.CompeNbr.AcceptsReturn = True
        Me.CompeNbr.BackColor = System.Drawing.SystemColors.Window
        Me.CompeNbr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CompeNbr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CompeNbr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CompeNbr.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.CompeNbr.Location = New System.Drawing.Point(300, 162)
        Me.CompeNbr.MaxLength = 0
        Me.CompeNbr.Name = "CompeNbr"
        Me.CompeNbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CompeNbr.Size = New System.Drawing.Size(62, 23)
        Me.CompeNbr.TabIndex = 3
        Me.CompeNbr.Text = " "
        '
        'BariNbr
        '
        Me.BariNbr.AcceptsReturn = True
        Me.BariNbr.BackColor = System.Drawing.SystemColors.Window
        Me.BariNbr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BariNbr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BariNbr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BariNbr.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.BariNbr.Location = New System.Drawing.Point(300, 130)
        Me.BariNbr.MaxLength = 0
        Me.BariNbr.Name = "BariNbr"
        Me.BariNbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BariNbr.Size = New System.Drawing.Size(62, 23)
        Me.BariNbr.TabIndex = 2
        Me.BariNbr.Text = " "
        '
        'FcsNbr
        '
        Me.FcsNbr.AcceptsReturn = True
        Me.FcsNbr.BackColor = System.Drawing.SystemColors.Window
        Me.FcsNbr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FcsNbr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FcsNbr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FcsNbr.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.FcsNbr.Location = New System.Drawing.Point(300, 97)
        Me.FcsNbr.MaxLength = 0
        Me.FcsNbr.Name = "FcsNbr"
        Me.FcsNbr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FcsNbr.Size = New System.Drawing.Size(61, 23)
        Me.FcsNbr.TabIndex = 1
        Me.FcsNbr.Text = " "
        '
        'MoveStepLabel
        '
        Me.MoveStepLabel.AutoSize = True
        Me.MoveStepLabel.BackColor = System.Drawing.SystemColors.Window
        Me.MoveStepLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.MoveStepLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MoveStepLabel.Location = New System.Drawing.Point(50, 270)
        Me.MoveStepLabel.Name = "MoveStepLabel"
        Me.MoveStepLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MoveStepLabel.Size = New System.Drawing.Size(116, 17)
        Me.MoveStepLabel.TabIndex = 24
        Me.MoveStepLabel.Text = "ステップ数："
        Me.MoveStepLabel.Visible = False
        '
        'Head
        '
        Me.Head.BackColor = System.Drawing.SystemColors.Window
        Me.Head.Cursor = System.Windows.Forms.Cursors.Default
        Me.Head.ForeColor = System.Drawing.Color.Blue
        Me.Head.Location = New System.Drawing.Point(10, 10)
        Me.Head.Name = "Head"
        Me.Head.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Head.Size = New System.Drawing.Size(762, 79)
        Me.Head.TabIndex = 19
        Me.Head.Text = "Label1"
        Me.Head.Visible = False
        '
        'MokuhyoComment
        '
        Me.MokuhyoComment.BackColor = System.Drawing.SystemColors.Window
        Me.MokuhyoComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.MokuhyoComment.Font = New System.Drawing.Font("ＭＳ 明朝", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MokuhyoComment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MokuhyoComment.Location = New System.Drawing.Point(460, 270)
        Me.MokuhyoComment.Name = "MokuhyoComment"
        Me.MokuhyoComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MokuhyoComment.Size = New System.Drawing.Size(197, 22)
        Me.MokuhyoComment.TabIndex = 17
        Me.MokuhyoComment.Text = "(焦点距離を指定)"
        '
        'DefocusComment
        '
        Me.DefocusComment.BackColor = System.Drawing.SystemColors.Window
        Me.DefocusComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.DefocusComment.Font = New System.Drawing.Font("ＭＳ 明朝", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DefocusComment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DefocusComment.Location = New System.Drawing.Point(460, 238)
        Me.DefocusComment.Name = "DefocusComment"
        Me.DefocusComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DefocusComment.Size = New System.Drawing.Size(182, 22)
        Me.DefocusComment.TabIndex = 16
        Me.DefocusComment.Text = "0の時､ｶﾚﾝﾄﾊﾞｯｸを採用"
        '
        'ObjComment
        '
        Me.ObjComment.BackColor = System.Drawing.SystemColors.Window
        Me.ObjComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.ObjComment.Font = New System.Drawing.Font("ＭＳ 明朝", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ObjComment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ObjComment.Location = New System.Drawing.Point(460, 206)
        Me.ObjComment.Name = "ObjComment"
        Me.ObjComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjComment.Size = New System.Drawing.Size(182, 22)
        Me.ObjComment.TabIndex = 15
        Me.ObjComment.Text = "0の時､ﾚﾝｽﾞﾃﾞｰﾀを採用"
        Me.ObjComment.Visible = False
        '
        'ZtargetLabel
        '
        Me.ZtargetLabel.AutoSize = True
        Me.ZtargetLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ZtargetLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ZtargetLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ZtargetLabel.Location = New System.Drawing.Point(20, 270)
        Me.ZtargetLabel.Name = "ZtargetLabel"
        Me.ZtargetLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ZtargetLabel.Size = New System.Drawing.Size(71, 17)
        Me.ZtargetLabel.TabIndex = 14
        Me.ZtargetLabel.Text = "目標値:"
        Me.ZtargetLabel.Visible = False
        '
        'DefocusLabel
        '
        Me.DefocusLabel.AutoSize = True
        Me.DefocusLabel.BackColor = System.Drawing.SystemColors.Window
        Me.DefocusLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.DefocusLabel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DefocusLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DefocusLabel.Location = New System.Drawing.Point(20, 239)
        Me.DefocusLabel.Name = "DefocusLabel"
        Me.DefocusLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DefocusLabel.Size = New System.Drawing.Size(159, 15)
        Me.DefocusLabel.TabIndex = 13
        Me.DefocusLabel.Text = "フォーカスシフト量:"
        '
        'ObjLabel
        '
        Me.ObjLabel.AutoSize = True
        Me.ObjLabel.BackColor = System.Drawing.SystemColors.Window
        Me.ObjLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ObjLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ObjLabel.Location = New System.Drawing.Point(20, 206)
        Me.ObjLabel.Name = "ObjLabel"
        Me.ObjLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjLabel.Size = New System.Drawing.Size(89, 17)
        Me.ObjLabel.TabIndex = 12
        Me.ObjLabel.Text = "物点距離:"
        Me.ObjLabel.Visible = False
        '
        'CompeLabel
        '
        Me.CompeLabel.AutoSize = True
        Me.CompeLabel.BackColor = System.Drawing.SystemColors.Window
        Me.CompeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CompeLabel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CompeLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CompeLabel.Location = New System.Drawing.Point(35, 170)
        Me.CompeLabel.Name = "CompeLabel"
        Me.CompeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CompeLabel.Size = New System.Drawing.Size(216, 15)
        Me.CompeLabel.TabIndex = 11
        Me.CompeLabel.Text = "コﾝペﾝセｰタレﾝｽﾞの最終面番号: "
        '
        'BariLabel
        '
        Me.BariLabel.BackColor = System.Drawing.SystemColors.Window
        Me.BariLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.BariLabel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BariLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BariLabel.Location = New System.Drawing.Point(35, 135)
        Me.BariLabel.Name = "BariLabel"
        Me.BariLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BariLabel.Size = New System.Drawing.Size(257, 27)
        Me.BariLabel.TabIndex = 10
        Me.BariLabel.Text = "バリエータレンズの最終面番号:"
        '
        'FocusLabel
        '
        Me.FocusLabel.AutoSize = True
        Me.FocusLabel.BackColor = System.Drawing.SystemColors.Window
        Me.FocusLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FocusLabel.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FocusLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FocusLabel.Location = New System.Drawing.Point(35, 100)
        Me.FocusLabel.Name = "FocusLabel"
        Me.FocusLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FocusLabel.Size = New System.Drawing.Size(203, 15)
        Me.FocusLabel.TabIndex = 0
        Me.FocusLabel.Text = "フォーカスレンズの最終面番号:"
        '
        'MemoryHozon
        '
        Me.MemoryHozon.BackColor = System.Drawing.SystemColors.Control
        Me.MemoryHozon.Cursor = System.Windows.Forms.Cursors.Default
        Me.MemoryHozon.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MemoryHozon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MemoryHozon.Location = New System.Drawing.Point(652, 411)
        Me.MemoryHozon.Name = "MemoryHozon"
        Me.MemoryHozon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MemoryHozon.Size = New System.Drawing.Size(133, 32)
        Me.MemoryHozon.TabIndex = 21
        Me.MemoryHozon.Text = "ﾒﾓﾘｰへ保存"
        Me.MemoryHozon.UseVisualStyleBackColor = False
        '
        'MemoryHyouji
        '
        Me.MemoryHyouji.BackColor = System.Drawing.SystemColors.Control
        Me.MemoryHyouji.Cursor = System.Windows.Forms.Cursors.Default
        Me.MemoryHyouji.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MemoryHyouji.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MemoryHyouji.Location = New System.Drawing.Point(652, 449)
        Me.MemoryHyouji.Name = "MemoryHyouji"
        Me.MemoryHyouji.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MemoryHyouji.Size = New System.Drawing.Size(133, 32)
        Me.MemoryHyouji.TabIndex = 22
        Me.MemoryHyouji.Text = "ﾒﾓﾘｰ表示"
        Me.MemoryHyouji.UseVisualStyleBackColor = False
        '
        'MemoShokika
        '
        Me.MemoShokika.BackColor = System.Drawing.SystemColors.Control
        Me.MemoShokika.Cursor = System.Windows.Forms.Cursors.Default
        Me.MemoShokika.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MemoShokika.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MemoShokika.Location = New System.Drawing.Point(652, 373)
        Me.MemoShokika.Name = "MemoShokika"
        Me.MemoShokika.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MemoShokika.Size = New System.Drawing.Size(133, 32)
        Me.MemoShokika.TabIndex = 20
        Me.MemoShokika.Text = "ﾒﾓﾘｰ初期化"
        Me.MemoShokika.UseVisualStyleBackColor = False
        '
        'UpdateTh
        '
        Me.UpdateTh.BackColor = System.Drawing.SystemColors.Control
        Me.UpdateTh.Cursor = System.Windows.Forms.Cursors.Default
        Me.UpdateTh.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UpdateTh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UpdateTh.Location = New System.Drawing.Point(652, 487)
        Me.UpdateTh.Name = "UpdateTh"
        Me.UpdateTh.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UpdateTh.Size = New System.Drawing.Size(133, 32)
        Me.UpdateTh.TabIndex = 23
        Me.UpdateTh.Text = "データ更新"
        Me.UpdateTh.UseVisualStyleBackColor = False
        Me.UpdateTh.Visible = False
        '
        'Kekka
        '
        Me.Kekka.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Kekka.Location = New System.Drawing.Point(7, 305)
        Me.Kekka.Name = "Kekka"
        Me.Kekka.Size = New System.Drawing.Size(635, 245)
        Me.Kekka.TabIndex = 24
        Me.Kekka.TabStop = False
        '
        'HelpButton
        '
        Me.HelpButton.BackColor = System.Drawing.SystemColors.Control
        Me.HelpButton.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HelpButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.HelpButton.Location = New System.Drawing.Point(659, 270)
        Me.HelpButton.Name = "HelpButton"
        Me.HelpButton.Size = New System.Drawing.Size(113, 32)
        Me.HelpButton.TabIndex = 10
        Me.HelpButton.Text = "ヘルプ [F1]"
        Me.HelpButton.UseVisualStyleBackColor = False
        '
        'Tansaku
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(797, 599)
        Me.Controls.Add(Me.HelpButton)
        Me.Controls.Add(Me.UpdateTh)
        Me.Controls.Add(Me.Kekka)
        Me.Controls.Add(Me.MemoryHyouji)
        Me.Controls.Add(Me.MemoShokika)
        Me.Controls.Add(Me.MemoryHozon)
        Me.Controls.Add(Me.MoveStepNbr)
        Me.Controls.Add(Me.ExeCute)
        Me.Controls.Add(Me.TansakuCancell)
        Me.Controls.Add(Me.Ztarget)
        Me.Controls.Add(Me.BfGiven)
        Me.Controls.Add(Me.ObjGiven)
        Me.Controls.Add(Me.CompeNbr)
        Me.Controls.Add(Me.BariNbr)
        Me.Controls.Add(Me.FcsNbr)
        Me.Controls.Add(Me.MoveStepLabel)
        Me.Controls.Add(Me.Head)
        Me.Controls.Add(Me.MokuhyoComment)
        Me.Controls.Add(Me.DefocusComment)
        Me.Controls.Add(Me.ObjComment)
        Me.Controls.Add(Me.ZtargetLabel)
        Me.Controls.Add(Me.DefocusLabel)
        Me.Controls.Add(Me.ObjLabel)
        Me.Controls.Add(Me.CompeLabel)
        Me.Controls.Add(Me.BariLabel)
        Me.Controls.Add(Me.FocusLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(84, 109)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(799, 601)
        Me.Name = "Tansaku"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "ズームポジションの探索"
        CType(Me.Kekka, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    'Windows フォーム デザイナで必要です。
    Public WithEvents MemoryHozon As System.Windows.Forms.Button
    Public WithEvents MemoryHyouji As System.Windows.Forms.Button
    Public WithEvents MemoShokika As System.Windows.Forms.Button
    Public WithEvents UpdateTh As System.Windows.Forms.Button
    Public WithEvents Kekka As System.Windows.Forms.PictureBox

#End Region
End Class
