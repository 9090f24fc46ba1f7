Option Strict Off
Option Explicit On

Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Rout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The constructor only runs the designer setup, which builds the menu bar and a large picture
    ''' box inside a panel that scrolls.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only when Disposing is True. The base form is always
        ' disposed after that.
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' ToolTip1 is created inside the components container, so Dispose releases it along with that
    ''' container.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents MnuClose As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuGraph As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Copy As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' MainMenu1 holds the four menu items in the order close, print, graph, copy. The print item
    ''' starts hidden.
    ''' </summary>
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Rout))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuGraph = New System.Windows.Forms.ToolStripMenuItem()
        Me.Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.DrawP = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MainMenu1.SuspendLayout()
        CType(Me.DrawP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuClose, Me.MnuPrint, Me.MnuGraph, Me.Copy})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.MainMenu1.Size = New System.Drawing.Size(782, 28)
        Me.MainMenu1.TabIndex = 0
        '
        'MnuClose
        '
        Me.MnuClose.Name = "MnuClose"
        Me.MnuClose.Size = New System.Drawing.Size(56, 24)
        Me.MnuClose.Text = "閉じる"
        '
        'MnuPrint
        '
        Me.MnuPrint.Name = "MnuPrint"
        Me.MnuPrint.Size = New System.Drawing.Size(49, 24)
        Me.MnuPrint.Text = "印刷"
        Me.MnuPrint.Visible = False
        '
        'MnuGraph
        '
        Me.MnuGraph.Name = "MnuGraph"
        Me.MnuGraph.Size = New System.Drawing.Size(51, 24)
        Me.MnuGraph.Text = "グラフ"
        '
        'Copy
        '
        Me.Copy.Name = "Copy"
        Me.Copy.Size = New System.Drawing.Size(52, 24)
        Me.Copy.Text = "コピー"
        '
        'DrawP
        '
        Me.DrawP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DrawP.Location = New System.Drawing.Point(0, 0)
        Me.DrawP.Name = "DrawP"
        Me.DrawP.Size = New System.Drawing.Size(2000, 3000)
        Me.DrawP.TabIndex = 0
        Me.DrawP.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.AutoScrollMargin = New System.Drawing.Size(3, 3)
        Me.Panel1.Controls.Add(Me.DrawP)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 28)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(782, 427)
        Me.Panel1.TabIndex = 1
        '
        'Rout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(782, 455)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("ＭＳ 明朝", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(50, 50)
        Me.MinimizeBox = False
        Me.Name = "Rout"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "光線追跡"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.DrawP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' DrawP starts at 2000 by 3000 pixels, larger than the window, so Panel1's auto-scroll lets
    ''' the user scroll over the drawing.
    ''' </summary>
    Friend WithEvents DrawP As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Clears DrawP, sets the title from the calculation method, grows the canvas to fit the step
    ''' count, then draws the saved MTF text.
    ''' </summary>
    Private Sub MultiMTFOut()
        '--------------------------------------------------------------
        'MultiMTF 印刷
        '--------------------------------------------------------------
        Dim native_vxx As Double 'ネイティブテクスト出力用VX測定位置
        Dim native_vyB As Double 'ネイティブテクスト出力用VY測定位置

        Dim pInfo As String

        Dim G As System.Drawing.Graphics
        ' All drawing in this method goes through G, which AutoRedraw returns for DrawP.
        G = AutoRedraw(DrawP)
        Dim XX As New System.Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim B As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim sf As System.Drawing.SizeF = Nothing

        Dim outstr As String

        ' Errors raised before this line, in AutoRedraw or the font and brush creation, do not
        ' reach the handler below.
        On Error GoTo Rout_Error

        Cursor.Current = Cursors.WaitCursor
        G.Clear(Color.White)
        MnuDirect = 1

        '----05/04/21----------
        If ComAnalysis.Language = "ENG" Then
            ' The English and Japanese branches give the same titles, except for the wording of
            ' the direct-integral suffix.
            Me.Text = "MTF"
            ' A suffix is added only when DiffNote is 1: FftDirectFlag 0 gives FFT, 1 gives direct
            ' integral, and any other value leaves plain "MTF".
            If DiffNote = 1 And FftDirectFlag = 0 Then
                Me.Text = "MTF (FFT)"
            Else
                If DiffNote = 1 And FftDirectFlag = 1 Then
                    Me.Text = "MTF (Direct Integral)"
                End If
            End If
        Else
            Me.Text = "MTF"
            If DiffNote = 1 And FftDirectFlag = 0 Then
                Me.Text = "MTF (FFT)"
            Else
                If DiffNote = 1 And FftDirectFlag = 1 Then
                    Me.Text = "MTF (直接積分)"
                End If
            End If
        End If
        '---------------------------------------------
        pInfo = vbCrLf & LensHeadder & vbCrLf

        ' The header text is only measured here, to get the line height; it is not drawn.
        sf = G.MeasureString(pInfo, XX)
        Dim MarginY As Double = sf.Width
        Dim height, PinSpacing As Double
        Dim total As Double
        height = sf.Height
        native_vxx = 0
        ' PinSpacing is the measured line height with 10 percent of extra leading.
        native_vyB = height * 1.1 * 2
        PinSpacing = height * 1.1

        ' The step count is multiplied by the line spacing and by 1.2, which leaves 20 percent of
        ' slack below the last line of text.
        total = PinSpacing * ComAnalysis.MTFstepNbr * 1.2
        ' The canvas only grows and never shrinks. For example, a line height of 17 gives a
        ' spacing of 18.7, and 100 steps need 2244, which stays under the initial 3000.
        If total >= Me.DrawP.Height Then Me.DrawP.Height = total


        ' The text starts half a line height in from the top-left corner.
        native_vxx = height * 0.5
        native_vyB = height * 0.5

        ' MojiSave is drawn as a single string. Its own line breaks give the rows, which is why
        ' only the total height has to fit.
        G.DrawString(ComAnalysis.MojiSave, XX, Brushes.Black, native_vxx, native_vyB)
        ' Without this exit, the normal path would run on into the error handler.
        Exit Sub

' Any runtime error after the On Error line lands here. The handler restores the cursor, closes
' file number 9 and shows a message in the current language.
Rout_Error:
        Cursor.Current = Cursors.Default

        FileClose(9)
        If ComAnalysis.Language = "ENG" Then
            ' Error 76 is Visual Basic's path-not-found error. Only this case gets the specific
            ' message with outstr appended. Every other error gets the generic message.
            If Err.Number = 76 Then
                MsgBox("File Path not found.--rout.MultiMTFOut" & vbCrLf & outstr, , DEFINI.AppName)
            Else
                MsgBox("Unexpected Error ocurred.--rout.MultiMTFOut", , DEFINI.AppName)
            End If
        Else
            If Err.Number = 76 Then
                MsgBox("パスが見つかりません。--rout.MultiMTFOut" & vbCrLf & outstr, , DEFINI.AppName)
            Else
                MsgBox("予期しないエラーが発生しました--rout.MultiMTFOut", , DEFINI.AppName)
            End If
        End If

    End Sub
End Class
