' Filters keys typed into cells of the Lens grid and handles navigation and Enter keys in its text
' editing control. TextEditCtrl_KeyPress decides by row and column whether a key may reach the
' cell. Once a key reaches the character filter for an editable cell, it disables the main menu
' and edit buttons, and also the LensDrawG commands when a lens drawing is open.
' dgvEditTextBox_PreviewKeyDown records in ComAnalysis how an edit with pending DEFINI.TempText is
' left. On Return it re-enables those controls, runs DEFINI.ConfirmE and refocuses the cell saved
' in DEFINI.TempRow and TempCol.
Partial Class MIVIRO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Editing control of the grid's text cells, declared WithEvents so that its PreviewKeyDown is
    ''' handled below.
    ''' </summary>
    Private WithEvents dgvEditTextBox As DataGridViewTextBoxEditingControl

    Public WithEvents m_MruList As MruList

    Private Sub TextEditCtrl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Msg As String
        Dim KeyStr As String = CStr(e.KeyChar)
        Dim strBack As String = vbBack
        Dim strDot As String = "."

        ' Chr(27) is Escape, and it is swallowed so that the key press never inserts a character.
        If KeyStr = Chr(27) Then
            e.Handled = True
        Else
            DEFINI.TempRow = Lens.CurrentCell.RowIndex
            DEFINI.TempCol = Lens.CurrentCell.ColumnIndex
            ' Columns 1, 3 and 5 never take typed keys.
            If DEFINI.TempCol = 1 Or DEFINI.TempCol = 3 Or DEFINI.TempCol = 5 Then
                e.Handled = True
            ElseIf 6 <= DEFINI.TempCol And DEFINI.TempCol <= 5 + DEFINI.Nwave And ComAnalysis.PickCoef(DEFINI.TempRow, 3) <> 0 Then
                Msg = "屈折率のピックアップ指定が有効です。"
                Msg = Msg & vbCrLf & "入力できません。"
                Msg = Msg & vbCrLf & "屈折率ピックアップの指定は、硝材名の"
                Msg = Msg & "直接再入力によって取消すことができます。"
                MsgBox(Msg, MsgBoxStyle.OkOnly, DEFINI.AppName)
                e.Handled = True
            ElseIf Lens.CurrentCell.ColumnIndex = 5 + DEFINI.Nwave + 2 Then
                e.Handled = True
            ElseIf Lens.CurrentCell.ColumnIndex = 5 + DEFINI.Nwave + 3 Then
                Msg = "付加データ欄では、キー入力はできません。"
                MsgBox(Msg, MsgBoxStyle.OkOnly, DEFINI.AppName)
                e.Handled = True
            ElseIf DEFINI.TempRow = 0 And DEFINI.TempCol <> 2 Then
                If ComAnalysis.Language = "ENG" Then
                    Msg = "Only 'Thickness' can be entered for object surface."
                Else
                    Msg = "物体面では、面間隔以外は入力できません。"
                End If
                MsgBox(Msg, MsgBoxStyle.OkOnly, DEFINI.AppName)
                e.Handled = True
                DEFINI.TempText = ""
            Else
                ' On row Msurf only column 2 and column 5 + Nwave + 1 go on to the character
                ' filter. Any other column rejects the key and leaves the controls enabled.
                If DEFINI.TempRow = DEFINI.Msurf And DEFINI.TempCol = 5 + DEFINI.Nwave + 1 Then
                ElseIf DEFINI.TempRow = DEFINI.Msurf And DEFINI.TempCol <> 2 Then
                    e.Handled = True
                    Exit Sub
                End If

                ' Column 4 lets through letters, digits, underscore, hyphen, parentheses, dot and
                ' backspace, and swallows every other key.
                If DEFINI.TempCol = 4 Then
                    '硝材名の入力
                    If KeyStr >= "0" And KeyStr <= "9" Then
                    ElseIf KeyStr >= "A" And KeyStr <= "Z" Then
                    ElseIf KeyStr >= "a" And KeyStr <= "z" Then
                    ElseIf KeyStr = "_" Or KeyStr = "-" Then
                    ElseIf KeyStr = "(" Or KeyStr = ")" Then
                    ElseIf KeyStr = strBack Then
                    ElseIf KeyStr = Chr(27) Then
                        e.Handled = True
                    ElseIf KeyStr = strDot Then
                    Else
                        e.Handled = True
                    End If
                Else
                    '数値の入力
                    If KeyStr >= "0" And KeyStr <= "9" Then
                    ElseIf KeyStr = "." Then
                    ElseIf KeyStr = "-" Then
                    ElseIf KeyStr = "+" Then
                    ElseIf KeyStr = "e" Or KeyStr = "E" Then
                    ElseIf KeyStr = strBack Then
                    ElseIf KeyStr = Chr(27) Then
                        e.Handled = True
                    ElseIf KeyStr = strDot Then
                    Else
                        ' Other columns let through only digits, dot, minus, plus, e or E and
                        ' backspace, so a key such as 'x' is swallowed here.
                        e.Handled = True
                    End If
                End If

                ' These controls are disabled even when the character filter above swallowed the
                ' key. They stay disabled until Return is handled in
                ' dgvEditTextBox_PreviewKeyDown.
                If ComAnalysis.LensDrawnFlag = 1 Then
                    My.Forms.LensDrawG.MnuClose.Enabled = False
                    My.Forms.LensDrawG.DrawOption.Enabled = False
                    My.Forms.LensDrawG.MnuZoom.Enabled = False
                    My.Forms.LensDrawG.Move_Renamed.Enabled = False
                    My.Forms.LensDrawG.CopyGraph.Enabled = False
                End If
                MainMenu1.Enabled = False
                EditClose.Enabled = False
                AspDataName.Enabled = False
                LensListButton.Enabled = False
                Kakunin.Enabled = False
                LensDrawButton.Enabled = False
                EditIns.Enabled = False
                EditDel.Enabled = False
                EditCopy.Enabled = False
                EditCut.Enabled = False
                EditPaste.Enabled = False
            End If
        End If
    End Sub

    Private Sub dgvEditTextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles dgvEditTextBox.PreviewKeyDown
        ' EnterKeyFlag is set before any other test, so Return always marks it and then also
        ' reaches the confirm step below.
        If e.KeyCode = Keys.Return Then ComAnalysis.EnterKeyFlag = 1

        DEFINI.TempRow = Lens.CurrentCell.RowIndex
        DEFINI.TempCol = Lens.CurrentCell.ColumnIndex

        Dim ErrFlag As Short
        Dim ConfirmMode As Short

        ' MessageForESC records how an edit with pending text was left: 1 Escape, 2 Tab,
        ' 3 Shift+Tab, 4 Right, 5 Left, 6 Up, 7 Down.
        If e.KeyCode = Keys.Escape And DEFINI.TempText <> "" Then
            ComAnalysis.MessageForESC = 1
        ElseIf e.KeyCode = Keys.Tab And Not e.Shift And DEFINI.TempText <> "" Then
            ComAnalysis.MessageForESC = 2
            ComAnalysis.EnterKeyFlag = 1
        Else
            ' With no pending text, Tab and Shift+Tab clear the current cell instead of recording
            ' a code.
            If e.KeyCode = Keys.Tab And DEFINI.TempText = "" Then
                Lens.CurrentCell = Nothing
            Else
                ' The Shift+Tab and arrow cases exit right after recording their code, so they
                ' never reach the Return handling. Escape and unshifted Tab with pending text end
                ' the handler through the first two branches.
                If e.KeyCode = Keys.Tab And e.Shift And DEFINI.TempText <> "" Then
                    ComAnalysis.MessageForESC = 3
                    ComAnalysis.EnterKeyFlag = 1
                    Exit Sub
                End If
                If e.KeyCode = Keys.Tab And e.Shift And DEFINI.TempText = "" Then
                    Lens.CurrentCell = Nothing
                Else
                    If e.KeyCode = Keys.Right And DEFINI.TempText <> "" Then
                        ComAnalysis.MessageForESC = 4
                        ComAnalysis.EnterKeyFlag = 1
                        Exit Sub
                    End If
                    If e.KeyCode = Keys.Left And DEFINI.TempText <> "" Then
                        ComAnalysis.MessageForESC = 5
                        ComAnalysis.EnterKeyFlag = 1
                        Exit Sub
                    End If
                    If e.KeyCode = Keys.Up And DEFINI.TempText <> "" Then
                        ComAnalysis.MessageForESC = 6
                        ComAnalysis.EnterKeyFlag = 1
                        Exit Sub
                    End If
                    If e.KeyCode = Keys.Down And DEFINI.TempText <> "" Then
                        ComAnalysis.MessageForESC = 7
                        ComAnalysis.EnterKeyFlag = 1
                        Exit Sub
                    End If
                End If
            End If

            ' Return matches none of the exiting branches above, so pressing it always runs this
            ' block.
            If e.KeyCode = Keys.Return Then
                ' Clearing TempText ends the pending edit, so later navigation keys no longer
                ' record a code.
                DEFINI.TempText = ""
                If ComAnalysis.LensDrawnFlag = 1 Then
                    My.Forms.LensDrawG.MnuClose.Enabled = True
                    My.Forms.LensDrawG.DrawOption.Enabled = True
                    My.Forms.LensDrawG.MnuZoom.Enabled = True
                    My.Forms.LensDrawG.Move_Renamed.Enabled = True
                    My.Forms.LensDrawG.CopyGraph.Enabled = True
                End If
                MainMenu1.Enabled = True
                EditClose.Enabled = True
                AspDataName.Enabled = True
                LensListButton.Enabled = True
                Kakunin.Enabled = True
                LensDrawButton.Enabled = True
                EditIns.Enabled = True
                EditDel.Enabled = True
                EditCopy.Enabled = True
                EditCut.Enabled = True
                EditPaste.Enabled = True

                ConfirmMode = 0
                ' ConfirmE is called with mode 0, and a nonzero ErrFlag afterwards selects the
                ' error path.
                Call DEFINI.ConfirmE(ConfirmMode, ErrFlag)
                ' Both outcomes put focus back on the cell saved in TempRow and TempCol, and the
                ' grid is indexed column first. On error the grid is also set enabled.
                If ErrFlag <> 0 Then
                    Lens.CurrentCell = Lens(DEFINI.TempCol, DEFINI.TempRow)
                    Lens.Enabled = True
                    Lens.Focus()
                Else
                    Lens.CurrentCell = Lens(DEFINI.TempCol, DEFINI.TempRow)
                    Lens.Focus()
                End If
            End If
        End If
    End Sub

End Class
