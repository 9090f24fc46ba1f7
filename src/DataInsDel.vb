' Dialog that inserts blank surfaces into, or deletes a range of surfaces from, the main form's
' lens grid, then moves the grid's focus to the edited place. Load reads DataInsDelFlag (1 insert,
' -1 delete) to label the form and fill the two boxes from the editor's selection. Both boxes
' follow the same cycle: Enter saves the text in Tag for Escape to restore, keys go through
' InpInt, and a non-empty TempText makes Enter or Leave reformat the box. OK checks the numbers,
' calls InsDel, reassigns the cell context menus, closes the form and runs ConfirmE. While the
' dialog is open the main form is disabled, and FormClosed enables it again.
Option Strict Off
Option Explicit On
Friend Class DataInsDel
	Inherits System.Windows.Forms.Form
	
	
	Private Sub DataInsDel_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        
        Dim strTemp As String
        Dim RowD As Short
        Dim ColD As Short
        Dim WaveD As Short
        Dim fDeltaN As Boolean

    End Sub
	
    ''' <summary>
    ''' Runs on every way the dialog ends (Cancel, the Me.Close in OK, or the window's close box),
    ''' so the main form and grid are always enabled again and both mode flags are reset to 0.
    ''' LensDrawG is enabled only when a drawing exists, which matches the check in Load.
    ''' </summary>
    Private Sub DataInsDel_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        InsFlag = 0
        DelFlag = 0

        MIVIRO.Enabled = True
        MIVIRO.Lens.Enabled = True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
        MIVIRO.Lens.Focus()

    End Sub

    Private Sub DataInsDel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Top = MIVIRO.Top + 100
        Left = MIVIRO.Left + 400

        ' Disabling the main form makes this dialog act as a modal one. FormClosed is the only
        ' place shown that enables it again.
        MIVIRO.Enabled = False 'True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
        TopMost = True

        InsDelStart.Focus()

        If LensOrAsp = 1 Then
            'Lens
            If DataInsDelFlag = 1 Then
                If Language = "ENG" Then
                    Me.Text = "Insert Surface"
                    Me.Label2.Text = "Before Surf."
                    Me.Label1.Text = ""
                Else
                    Me.Text = "面の挿入"
                    Me.Label1.Text = "面の前に"
                End If

                ' The start surface is clamped to 1..RowCount-1. For example, with RowCount 6 a
                ' selection start of 0 becomes 1 and a start of 9 becomes 5.
                InsDelStartV = EditSelStart
                If InsDelStartV < 1 Then InsDelStartV = 1
                If InsDelStartV > MIVIRO.Lens.RowCount - 1 Then InsDelStartV = MIVIRO.Lens.RowCount - 1
                ' "{0,5:0}" rounds to a whole number and right-aligns it in five characters, so 3
                ' is shown as "    3".
                InsDelStart.Text = String.Format("{0,5:0}", InsDelStartV)
                If Language = "ENG" Then
                    Me.Label3.Visible = True
                    Me.Label3.Text = "Insert "
                    Me.InsDelComment.Text = " surfaces"
                Else

                    Me.Label3.Visible = True
                    Me.InsDelComment.Text = "面分を挿入"
                End If
                ' In insert mode the second box holds a count of surfaces, and it starts at 1.
                InsDelNbr.Enabled = True
                InsDelNbrV = 1
                InsDelNbr.Text = String.Format("{0,5:0}", InsDelNbrV)
            ElseIf DataInsDelFlag = -1 Then
                If Language = "ENG" Then
                    Me.Text = "Delete surface"
                    Me.Label1.Text = ""
                    Me.Label2.Text = "Delete from Surf."
                Else
                    Me.Text = "面の削除"
                    Me.Label1.Text = "面から"
                End If
                InsDelStartV = EditSelStart
                If InsDelStartV < 1 Then InsDelStartV = 1
                If InsDelStartV > MIVIRO.Lens.RowCount - 1 Then InsDelStartV = MIVIRO.Lens.RowCount - 1

                Me.Label3.Visible = True
                ' In delete mode the second box is disabled and holds the end surface, EditSelEnd,
                ' not a count. The range to delete therefore comes from the editor's selection,
                ' and this value is not clamped.
                InsDelNbr.Enabled = False
                InsDelStart.Text = String.Format("{0,5:0}", InsDelStartV)
                If Language = "ENG" Then
                    Me.Label3.Text = "To surf."
                    Me.InsDelComment.Text = ""
                Else
                    Me.InsDelComment.Text = "面までを削除"
                End If

                InsDelNbrV = EditSelEnd
                InsDelNbr.Text = String.Format("{0,5:0}", InsDelNbrV)

            End If

        ElseIf LensOrAsp = 2 Then
            'Asphere


        End If

        ' A non-empty TempText marks input that Enter or Leave still has to reformat. Clearing it
        ' here leaves the preset values exactly as they were formatted above.
        TempText = ""
        InsDelNbr.Focus()
        InsDelNbr.SelectAll()


        Dim strTemp As String

    End Sub

	
	''' <summary>
	''' Closing only triggers FormClosed. The grid is not changed.
	''' </summary>
	Private Sub InsDelCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InsDelCancel.Click
		
		Close()
		
	End Sub
	
	
	''' <summary>
	''' SelectAll overrides the caret position set just before it, so a click always selects the
	''' whole number.
	''' </summary>
	Private Sub InsDelNbr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsDelNbr.Click
		InsDelNbr.SelectionStart = InsDelNbr.TextLength
		InsDelNbr.SelectAll()
	End Sub
	
	Private Sub InsDelNbr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsDelNbr.Enter
        ' Tag keeps the text as it was on entry, and KeyUp puts it back when Escape is pressed.
        InsDelNbr.Tag = InsDelNbr.Text
		InsDelNbr.SelectionStart = InsDelNbr.TextLength
		InsDelNbr.SelectAll()
	End Sub
	
    ''' <summary>
    ''' Every key except Down is marked Handled. KeyDown's Handled does not suppress KeyPress, so
    ''' typed characters still reach the KeyPress handler. Down moves focus to the OK button.
    ''' </summary>
    Private Sub InsDelNbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles InsDelNbr.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            eventArgs.Handled = True
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            InsDelOKButton.Focus()
        Else
            eventArgs.Handled = True
        End If

    End Sub
	
    ''' <summary>
    ''' Every character is marked Handled, so the TextBox never inserts a character itself. Enter
    ''' only reformats the box, and all other keys are passed to InpInt together with the box and a
    ''' width of 5.
    ''' </summary>
    Private Sub InsDelNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles InsDelNbr.KeyPress
        Dim KeyAsciicr As String
        Dim KeyAscii As String = eventArgs.KeyChar
        Dim lfInp As Double
        Dim stInp As String

        KeyAsciicr = vbCr

        ' Val reads the leading number and the format rounds it. For example, "3.6" becomes "
        ' 4" and "12x" becomes "   12".
        If eventArgs.KeyChar = Chr(13) And TempText <> "" Then
            lfInp = Val(InsDelNbr.Text)
            stInp = String.Format("{0,5:0}", lfInp)
            InsDelNbr.Text = stInp
            TempText = ""
            eventArgs.Handled = True
            InsDelNbr.SelectionStart = InsDelNbr.TextLength
            InsDelNbr.SelectAll()
        ElseIf eventArgs.KeyChar = Chr(13) And TempText = "" Then
            eventArgs.Handled = True
            InsDelNbr.SelectionStart = InsDelNbr.TextLength
            InsDelNbr.SelectAll()
        Else
            Call InpInt(InsDelNbr, 5, KeyAscii)
            eventArgs.Handled = True
            InsDelNbr.SelectionStart = InsDelNbr.TextLength
            InsDelNbr.SelectAll()
        End If
    End Sub

    Private Sub InsDelNbr_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InsDelNbr.KeyUp

        ' Escape is handled on key-up and restores the text saved on Enter. This undoes any typing
        ' done since the box gained focus.
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            InsDelNbr.Text = InsDelNbr.Tag
            InsDelNbr.SelectionStart = InsDelNbr.TextLength
            InsDelNbr.SelectAll()
        End If

    End Sub
	
	''' <summary>
	''' Does the same reformatting as Enter, so a value left by tabbing or clicking away is also
	''' normalized before OK reads it.
	''' </summary>
	Private Sub InsDelNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InsDelNbr.Leave
        Dim lfInp As Double
        Dim stInp As String

        If TempText <> "" Then
            lfInp = Val(InsDelNbr.Text)
            stInp = String.Format("{0,5:0}", lfInp)
            TempText = ""
            InsDelNbr.Text = stInp
        ElseIf TempText = "" Then
        End If

    End Sub
	
	''' <summary>
	''' Edits a grid reached late-bound through MIVIRO.Controls("Lens") with AddItem, RemoveItem,
	''' Row, Col and Text. It adds or removes rows, renumbers column 0, and then rebuilds Rd, cv, Th
	''' and Rn from columns 3 to 7 of each surface row.
	''' </summary>
	Private Sub InsDelOK()
        Dim st1 As String
        Dim stt As String
        st1 = ""
        stt = ""

		Dim NumSf As Integer
		Dim i As Integer
        Dim nsi As Object
		Dim strN1 As Short
        Dim EditNbr As Short

        Dim DelEdit As Short
        Dim EditStartNbr As Short
        Dim DelRow As Short
        Dim DelText As String

        If LensOrAsp = 1 Then
            'Lens

            If DataInsDelFlag = 1 Then
                ' Rows are added two places past the start surface. For example, with InsDelStartV
                ' 3 and a count of 2, EditStartNbr is 4 and the new rows go in at indexes 5 and 6,
                ' each with columns 3 to 7 blanked.
                EditStartNbr = InsDelStartV + 1
                NumSf = InsDelNbrV

                For i = 1 To NumSf
                    EditNbr = EditStartNbr + i - 1 + 1

                    CObj(MIVIRO.Controls("Lens")).AddItem(Str(EditNbr), EditNbr)
                    CObj(MIVIRO.Controls("Lens")).Row = EditNbr
                    For nsi = 3 To 7
                        CObj(MIVIRO.Controls("Lens")).Col = nsi
                        CObj(MIVIRO.Controls("Lens")).Text = "                "
                    Next nsi
                Next i

                ' After rows move, each row nsi is given the label Str(nsi-1) in column 0, so row
                ' 1 reads " 0". Str adds a leading space to positive numbers.
                strN1 = CObj(MIVIRO.Controls("Lens")).Rows - 1
                For nsi = 1 To strN1
                    CObj(MIVIRO.Controls("Lens")).Row = nsi
                    CObj(MIVIRO.Controls("Lens")).Col = 0
                    CObj(MIVIRO.Controls("Lens")).Text = Str(nsi - 1)

                Next nsi
            ElseIf DataInsDelFlag = -1 Then
                ' The same index is removed on each pass because later rows shift up each time.
                ' For example, start 2 and end 4 gives a count of 3 and removes row 3 three times,
                ' which takes the original rows 3, 4 and 5.
                EditStartNbr = InsDelStartV
                NumSf = InsDelNbrV - InsDelStartV + 1
                For i = 1 To NumSf
                    DelEdit = EditStartNbr + 1
                    CObj(MIVIRO.Controls("Lens")).RemoveItem(DelEdit)
                Next i

                strN1 = CObj(MIVIRO.Controls("Lens")).Rows - 1
                For nsi = 1 To strN1
                    CObj(MIVIRO.Controls("Lens")).Row = nsi
                    CObj(MIVIRO.Controls("Lens")).Col = 0
                    CObj(MIVIRO.Controls("Lens")).Text = Str(nsi - 1)

                Next nsi
            End If

            ' Surface i is read from grid row i+1, for i from 0 to Rows-2.
            Msurf = CObj(MIVIRO.Controls("Lens")).Rows - 2
            For i = 0 To Msurf
                CObj(MIVIRO.Controls("Lens")).Row = i + 1
                CObj(MIVIRO.Controls("Lens")).Col = 3
                Rd(i) = Val(CObj(MIVIRO.Controls("Lens")).Text)
                cv(i) = 0.0#
                ' A blank or zero radius gives a curvature of 0, which treats the surface as flat
                ' and avoids a division by zero.
                If Rd(i) = 0.0# Then
                Else
                    cv(i) = 1.0# / Rd(i)
                End If
                CObj(MIVIRO.Controls("Lens")).Col = 4
                Th(i) = Val(CObj(MIVIRO.Controls("Lens")).Text)
                ' Only surface 0 has a zero thickness replaced, with 1.0E+15. Other surfaces keep
                ' a thickness of 0.
                If i = 0 And Th(i) = 0.0# Then
                    Th(i) = 1.0E+15
                End If
                ' For each of the three index columns, a blank or zero cell (Val returns 0) leaves
                ' the index at 1.0.
                Rn(i, 1) = 1.0#
                CObj(MIVIRO.Controls("Lens")).Col = 5
                Dim lfGV As Double
                lfGV = Val(CObj(MIVIRO.Controls("Lens")).Text)
                If lfGV = 0.0# Then
                Else
                    Rn(i, 1) = lfGV
                End If
                Rn(i, 2) = 1.0#
                CObj(MIVIRO.Controls("Lens")).Col = 6
                lfGV = Val(CObj(MIVIRO.Controls("Lens")).Text)
                If lfGV = 0.0# Then
                Else
                    Rn(i, 2) = lfGV
                End If
                Rn(i, 3) = 1.0#
                CObj(MIVIRO.Controls("Lens")).Col = 7
                lfGV = Val(CObj(MIVIRO.Controls("Lens")).Text)
                If lfGV = 0.0# Then
                Else
                    Rn(i, 3) = lfGV
                End If
            Next i

        ElseIf LensOrAsp = 2 Then
            'Asphere


        End If


    End Sub

    Private Sub InsDelOKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InsDelOKButton.Click
        Dim i As Short
        Dim j As Short
        Dim stra As String
        Dim LensSfP1 As Short
        Dim lfVal As Double
        Dim NonSameFlag As Short
        Dim ip As Short
        Dim ErrFlag As Short
        Dim DefCheck As Short

        If LensOrAsp = 1 Then
            'レンズの場合
            InsDelStartV = Val(InsDelStart.Text)
            InsDelNbrV = Val(InsDelNbr.Text)

            ' For example, with RowCount 7 the start surface must be from 1 to 6. The dialog stays
            ' open with focus on the start box when it is not.
            If InsDelStartV <= 0 Or InsDelStartV > MIVIRO.Lens.RowCount - 1 Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("'Insert' surface number must be >=1 and <= image surface numeber.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("第0面の前や像面の後に面を挿入することはできません。", MsgBoxStyle.OkOnly, AppName)
                End If
                InsDelStart.Focus()
                Exit Sub
            End If

            If InsDelNbrV < 1 Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Number of surfaces mast be > 0.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("面数は正値が必要です。", MsgBoxStyle.OkOnly, AppName)
                End If
                InsDelNbr.Focus()
                Exit Sub
            End If

            If DataInsDelFlag = 1 Then
                If TrialFlag = 1 Then
                    ' The surface count after inserting is RowCount-2 plus the count. For example,
                    ' with TrialFlag set and RowCount 12, inserting 1 surface gives 11, which is
                    ' over 10, so the request is refused.
                    LensUpLimNbr = 10
                Else
                    LensUpLimNbr = 99
                End If
                If MIVIRO.Lens.RowCount - 2 + InsDelNbrV > LensUpLimNbr Then
                    If ComAnalysis.Language = "ENG" Then
                        MsgBox("Number of surfaces will be larger than Max number (" & LensUpLimNbr & "). Request canceled.", MsgBoxStyle.OkOnly, AppName)
                    Else

                        MsgBox("面数が制限(" & LensUpLimNbr & ")を超えるので処理を行いません", MsgBoxStyle.OkOnly, AppName)
                    End If
                    InsDelNbr.Focus()
                    Exit Sub
                End If
            ElseIf DataInsDelFlag = -1 Then
                ' In delete mode InsDelNbrV holds the end surface from the disabled second box,
                ' not a count, so the count is worked out from the start and end surfaces.
                If MIVIRO.Lens.RowCount - 2 - (InsDelNbrV - InsDelStartV + 1) < LensLoLimNbr Then
                    ' For example, with RowCount 8, deleting surfaces 3 to 5 removes 3 and leaves
                    ' 8-2-3 = 3 surfaces. The request is refused if that is below LensLoLimNbr.
                    If ComAnalysis.Language = "ENG" Then
                        MsgBox("Number of surfaces will be smaller than Min number (" & LensLoLimNbr & "). Request canceled.", MsgBoxStyle.OkOnly, AppName)
                    Else

                        MsgBox("面数下限(" & LensLoLimNbr & ")より小さくなるので処理を行いません", MsgBoxStyle.OkOnly, AppName)
                    End If
                    InsDelNbr.Focus()
                    Exit Sub
                End If
            End If

        ElseIf LensOrAsp = 2 Then
            'Asphere


        End If

        ' The grid stays hidden while InsDel changes rows and the menus are reassigned. It is
        ' shown again on the error exit and at the Visible = True line below.
        MIVIRO.Lens.Visible = False

        ' When InsDel reports an error, the grid is shown again and the dialog stays open, so the
        ' user can change the values.
        Call InsDel(DataInsDelFlag, ErrFlag)
        If ErrFlag <> 0 Then
            MIVIRO.Lens.Visible = True
            Exit Sub
        End If

        ' The first matching branch sets each cell's menu, and cells that match no branch keep
        ' their current menu. The spot and aperture columns depend on Nwave: with Nwave 3, column
        ' 11 gets MnuSP and column 10 gets MnuCA. Row 1 gets the solve menus in columns 1 and 3,
        ' and rows 2 to Msurf-1 get the plain ones. The row limits use Msurf as it stands after
        ' InsDel.
        For i = 1 To MIVIRO.Lens.RowCount - 1
            For j = 1 To MIVIRO.Lens.ColumnCount - 1
                If j = 5 + Nwave + 3 And i >= 1 And i < Msurf Then
                    MIVIRO.Lens(j, i).ContextMenuStrip = MIVIRO.MnuSP
                ElseIf j = 5 + Nwave + 2 And i >= 1 And i < Msurf Then
                    MIVIRO.Lens(j, i).ContextMenuStrip = MIVIRO.MnuCA
                ElseIf j = 1 And i = 1 Then
                    MIVIRO.Lens(j, i).ContextMenuStrip = MIVIRO.MnuShapeSolve
                ElseIf j = 1 And i >= 2 And i <= Msurf - 1 Then
                    MIVIRO.Lens(j, i).ContextMenuStrip = MIVIRO.MnuShape
                ElseIf j = 3 And i = 1 Then
                    MIVIRO.Lens(j, i).ContextMenuStrip = MIVIRO.MnuThicSolve
                ElseIf j = 3 And i >= 2 And i <= Msurf - 1 Then
                    MIVIRO.Lens(j, i).ContextMenuStrip = MIVIRO.MnuThick
                ElseIf j = 5 And i >= 2 And i <= Msurf - 1 Then
                    MIVIRO.Lens(j, i).ContextMenuStrip = MIVIRO.MnuIndex
                End If
            Next j
        Next i

        MIVIRO.Lens.Visible = True
        ' Close runs FormClosed at once, which enables the main form again. The code after this
        ' line still runs, and it uses only the main form and shared values.
        Me.Close()

        If LensOrAsp = 1 Then
            'Lens
            j = 0
            ' When ConfirmE leaves MojiEfl non-numeric, the user only gets a warning. The insert
            ' or delete stays in place.
            Call ConfirmE(j, DefCheck)
            If IsNumeric(MojiEfl) = False Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Note: Paraxial raytrace failed.", MsgBoxStyle.Exclamation, AppName)
                Else
                    MsgBox("近軸光線の追跡不能", MsgBoxStyle.Exclamation, AppName)
                End If
            End If

            ' A non-zero DefCheck returns to the cell stored in TempCol and TempRow. Otherwise
            ' column 0 is selected at the start row when inserting, or at the row before the
            ' deleted range when deleting (deleting from 3 selects row 2), and that cell is
            ' highlighted.
            If DefCheck Then
                MIVIRO.Lens.CurrentCell = MIVIRO.Lens(TempCol, TempRow) ' Now Current Cell
                MIVIRO.Lens.Enabled = True
                MIVIRO.Lens.Focus()
            Else
                MIVIRO.Lens.ClearSelection() ' 選択されているセル範囲をクリアする
                If DataInsDelFlag = 1 Then
                    TempRow = InsDelStartV
                    TempCol = 0
                ElseIf DataInsDelFlag = -1 Then
                    TempRow = InsDelStartV - 1
                    TempCol = 0
                End If
                LDrow = TempRow
                LDcol = TempCol
                MIVIRO.Lens.CurrentCell = MIVIRO.Lens(TempCol, TempRow) ' Now Current Cell
                MIVIRO.Lens.CurrentCell.Style.BackColor = System.Drawing.Color.MidnightBlue
                MIVIRO.Lens.CurrentCell.Style.ForeColor = System.Drawing.Color.White
                MIVIRO.Lens.Focus()
            End If
        ElseIf LensOrAsp = 2 Then
            'Asp
        End If

    End Sub

    Private Sub InsDelStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsDelStart.Click
        ' Unlike the count box, this box does not set a caret position and only selects all of its
        ' text.
        InsDelStart.SelectAll()
    End Sub

    Private Sub InsDelStart_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsDelStart.Enter
        ' Saves the entry text so that Escape in KeyUp can restore it.
        InsDelStart.Tag = InsDelStart.Text
        InsDelStart.SelectAll()
    End Sub

    ''' <summary>
    ''' Only Down gets through, and it moves focus to the second box. Every other key, Up included,
    ''' is marked Handled here.
    ''' </summary>
    Private Sub InsDelStart_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles InsDelStart.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Down Then
            InsDelNbr.Focus()
        Else
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Uses the same Enter and InpInt handling as the count box, with the same width of 5.
    ''' </summary>
    Private Sub InsDelStart_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles InsDelStart.KeyPress
        Dim KeyAsciicr As String
        Dim KeyAscii As String = eventArgs.KeyChar
        Dim lfInp As Double
        Dim stInp As String

        KeyAsciicr = vbCr

        If eventArgs.KeyChar = Chr(13) And TempText <> "" Then
            lfInp = Val(InsDelStart.Text)
            stInp = String.Format("{0,5:0}", lfInp)
            InsDelStart.Text = stInp
            TempText = ""
            eventArgs.Handled = True
            InsDelStart.SelectAll()
        ElseIf eventArgs.KeyChar = Chr(13) And TempText = "" Then
            eventArgs.Handled = True
            InsDelStart.SelectAll()
        Else
            Call InpInt(InsDelStart, 5, KeyAscii)
            eventArgs.Handled = True
            InsDelStart.SelectAll()
        End If
    End Sub

    Private Sub InsDelStart_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InsDelStart.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            ' Puts back the text saved on Enter and selects it.
            InsDelStart.Text = InsDelStart.Tag
            InsDelStart.SelectAll()
        End If

    End Sub

    ''' <summary>
    ''' Reformats pending input when focus leaves, the same way as the count box.
    ''' </summary>
    Private Sub InsDelStart_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InsDelStart.Leave
        Dim lfInp As Double
        Dim stInp As String

        If TempText <> "" Then
            lfInp = Val(InsDelStart.Text)
            stInp = String.Format("{0,5:0}", lfInp)
            TempText = ""
            InsDelStart.Text = stInp
        ElseIf TempText = "" Then
        End If
    End Sub

End Class
