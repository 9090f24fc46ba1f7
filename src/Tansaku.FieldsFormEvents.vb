' Handles keys, focus and opening and closing for a dialog form's numeric entry fields and its
' DataMemory result store. The fields share one pattern: Enter saves the text in Tag, each typed
' key goes to InpFloat or InpInt and is then suppressed, Enter, Tab or Leave reformats and
' right-aligns the text, and Escape puts the Tag text back. Arrow keys and the Activated handler
' move focus between fields depending on the shared Mokuteki and Gunsu values. Load resets the
' fields and DataMemory and disables MIVIRO. FormClosed restores MIVIRO unless Hyouji is still
' visible.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class Tansaku
    Inherits System.Windows.Forms.Form

    Private Sub BfGiven_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BfGiven.KeyPress
        ' KeyAscii is the typed character as a code; setting it to 0 later marks the key as
        ' consumed, and the end of the handler acts on that.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim Str3 As String
        Dim Str1 As String = Chr(KeyAscii)
        Str3 = vbCr

        ' Enter commits the value: Val parses the text, then a format is chosen by size. For
        ' example, 123456.7 gives 1.234567E+05 and 0.5 gives 0.500000. Zero is tested first
        ' because it would otherwise match the <= 0.00001 test and show in exponent form.
        If Str1 = Str3 Then
            TempText = ""
            BfGivenV = Val(BfGiven.Text)
            If BfGivenV = 0 Then
                BfGiven.Text = VB6.Format(BfGivenV, "0.000000")
            ElseIf System.Math.Abs(BfGivenV) >= 100000.0# Or System.Math.Abs(BfGivenV) <= 0.00001 Then
                BfGiven.Text = VB6.Format(BfGivenV, "0.000000E+00")
            Else
                BfGiven.Text = VB6.Format(BfGivenV, "0.000000")
            End If
            ' The sixteen @ placeholders pad the text on the left with spaces to 16 characters.
            ' This matches the RSet width of 16 that Load uses, so the column stays right-aligned.
            BfGiven.Text = VB6.Format(BfGiven.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            ' Every other key, backspace included, is passed to InpFloat with width 16. The key
            ' itself is always suppressed, so the box text changes only through that call.
            InpFloat(BfGiven, 16, Str1, 1)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        ' A suppressed key also selects the whole text, so the next key typed replaces it instead
        ' of adding to it.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            BfGiven.SelectAll()
        End If
    End Sub

    Private Sub BfGiven_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BfGiven.KeyUp

        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Escape restores the text kept in Tag, which undoes edits made since that snapshot.
            BfGiven.Text = BfGiven.Tag
            BfGiven.SelectAll()
        End If

    End Sub

    Private Sub BfGiven_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BfGiven.Leave

        TempText = ""
        ' This repeats the Enter-key formatting, so BfGivenV and the shown text are also committed
        ' when focus leaves by mouse or Tab.
        BfGivenV = Val(BfGiven.Text)
        If BfGivenV = 0 Then
            BfGiven.Text = VB6.Format(BfGivenV, "0.000000")
        ElseIf System.Math.Abs(BfGivenV) >= 100000.0# Or System.Math.Abs(BfGivenV) <= 0.00001 Then
            BfGiven.Text = VB6.Format(BfGivenV, "0.000000E+00")
        Else
            BfGiven.Text = VB6.Format(BfGivenV, "0.000000")
        End If
        BfGiven.Text = VB6.Format(BfGiven.Text, "@@@@@@@@@@@@@@@@")

    End Sub

    Private Sub CompeNbr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompeNbr.Click
        CompeNbr.SelectAll()

    End Sub

    Private Sub CompeNbr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompeNbr.Enter
        ' Entering the field saves the current text in Tag for the Escape handler to restore.
        CompeNbr.Tag = CompeNbr.Text
        CompeNbr.SelectAll()

    End Sub

    Private Sub CompeNbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CompeNbr.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Focus routing depends on the Mokuteki and Gunsu pair. For Mokuteki 3, or Mokuteki 1 with
        ' Gunsu 2, the key is left unhandled. Any pair not listed marks the key as handled. With
        ' Mokuteki 1 and Gunsu 4, Down goes to ObjGiven only while it is visible and to BfGiven
        ' otherwise.
        If Mokuteki = 1 And Gunsu = 2 Then
            ' Do nothing
        ElseIf Mokuteki = 1 And Gunsu = 4 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                If ObjGiven.Visible Then
                    ObjGiven.Focus()
                Else
                    BfGiven.Focus()
                End If
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
                BariNbr.Focus()
            End If
        ElseIf Mokuteki = 2 Then
            If KeyCode = System.Windows.Forms.Keys.Up Then
                BariNbr.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
                ObjGiven.Focus()
            End If
        ElseIf Mokuteki = 3 Then
            Exit Sub
        ElseIf Mokuteki = 4 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                Ztarget.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
                BariNbr.Focus()
            End If
        ElseIf Mokuteki = 11 And Gunsu = 4 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                ObjGiven.Focus()
            ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
                BariNbr.Focus()
            End If
        Else
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub CompeNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CompeNbr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim signFlag As Short
        Dim Str1 As String
        Dim Str2 As String
        Dim Str3 As String
        Str1 = Chr(KeyAscii)
        Str2 = Chr(8)
        Str3 = vbCr
        Dim Str4 As String = vbTab

        signFlag = Val(CompeNbr.Text)

        ' Enter or Tab commits the entry. The five @ placeholders right-align it to width 5, so
        ' "12" becomes "   12", matching Load's RSet width of 5.
        If Str1 = Str3 Or Str1 = Str4 Then
            TempText = ""
            KeyAscii = 0
            CompeNbr.Text = VB6.Format(CompeNbr.Text, "@@@@@")
        Else
            ' Ordinary keys go to InpInt with width 4 and are always suppressed afterwards.
            InpInt(CompeNbr, 4, Str1)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            CompeNbr.SelectAll()
        End If

    End Sub

    Private Sub CompeNbr_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CompeNbr.KeyUp

        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            CompeNbr.Text = CompeNbr.Tag
            CompeNbr.SelectAll()
        End If

    End Sub

    Private Sub CompeNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CompeNbr.Leave

        Dim lo_CNr As Short = Val(CompeNbr.Text)
        TempText = ""
        ' Leave pads the text to five characters, the same as the Enter and Tab path.
        CompeNbr.Text = VB6.Format(CompeNbr.Text, "@@@@@")

    End Sub

    Private Sub FcsNbr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FcsNbr.Click
        FcsNbr.SelectAll()

    End Sub

    Private Sub FcsNbr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FcsNbr.Enter
        FcsNbr.Tag = FcsNbr.Text
        FcsNbr.SelectAll()

    End Sub

    Private Sub FcsNbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles FcsNbr.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Down moves to BariNbr only for Mokuteki 1 with Gunsu 3 or 4, and for Mokuteki 11 with
        ' Gunsu 4. Unlisted pairs mark the key as handled.
        If Mokuteki = 1 And Gunsu = 2 Then
            ' Do nothing
        ElseIf Mokuteki = 1 And Gunsu = 3 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                BariNbr.Focus()
            End If
        ElseIf Mokuteki = 1 And Gunsu = 4 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                BariNbr.Focus()
            End If
        ElseIf Mokuteki = 11 And Gunsu = 4 Then
            If KeyCode = System.Windows.Forms.Keys.Down Then
                BariNbr.Focus()
            End If
        ElseIf Mokuteki = 2 Then
            ' Do nothing
        ElseIf Mokuteki = 3 Then
            ' Do nothing
        Else
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub FcsNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FcsNbr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim lo_tempbuffer As String
        Dim signFlag As Short
        Dim Str1 As String
        Dim Str2 As String
        Dim Str3 As String
        Dim Str4 As String
        lo_tempbuffer = ""
        Str1 = Chr(KeyAscii)
        Str2 = Chr(8)
        Str3 = vbCr
        Str4 = vbTab

        ' signFlag is the integer value of the text before this key is processed. The Mokuteki 11
        ' label update below uses it.
        signFlag = Val(FcsNbr.Text)

        If Str1 = Str3 Or Str1 = Str4 Then
            TempText = ""
            KeyAscii = 0
            FcsNbr.Text = VB6.Format(FcsNbr.Text, "@@@@@")
            If Mokuteki = 11 Then
                ' Th is indexed only when 0 < n < Msurf. Otherwise lo_tempbuffer stays empty and
                ' the label shows no number. For example, n = 3 with Msurf 10 shows Th(3)
                ' formatted with five decimals.
                If 0 < signFlag And signFlag < Msurf Then
                    lo_tempbuffer = VB6.Format(Th(signFlag), "#0.00000")
                End If

                If Language = "ENG" Then
                    ObjLabel.Text = "G1-G2 space     " & lo_tempbuffer & "～"
                Else
                    ' The non-English branch reaches the same ObjLabel control by name through the
                    ' Controls collection.
                    CObj(Me.Controls("ObjLabel")).Text = "第1-2群間現在値 " & lo_tempbuffer & "～"
                End If

            End If
        Else
            InpInt(FcsNbr, 4, Str1)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            FcsNbr.SelectAll()
        End If

    End Sub

    Private Sub FcsNbr_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FcsNbr.KeyUp

        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            FcsNbr.Text = FcsNbr.Tag
            FcsNbr.SelectAll()
        End If

    End Sub

    Private Sub FcsNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FcsNbr.Leave

        Dim lo_FCnr As Short
        Dim lo_tempbuffer As String
        lo_tempbuffer = ""
        TempText = ""
        ' The field number is read before the text is padded, and Val ignores the leading spaces
        ' anyway.
        lo_FCnr = Val(FcsNbr.Text)
        FcsNbr.Text = VB6.Format(FcsNbr.Text, "@@@@@")

        ' Leave refreshes the Mokuteki 11 label the same way as the Enter and Tab path, so the
        ' label follows the field whichever way focus leaves it.
        If Mokuteki = 11 Then
            If 0 < lo_FCnr And lo_FCnr < Msurf Then
                lo_tempbuffer = VB6.Format(Th(lo_FCnr), "#0.00000")
            End If

            If Language = "ENG" Then
                ObjLabel.Text = "G1-G2 space     " & lo_tempbuffer & "～"
            Else
                CObj(Me.Controls("ObjLabel")).Text = "第1-2群間現在値 " & lo_tempbuffer & "～"
            End If

        End If

    End Sub

    Private Sub Tansaku_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated

        ' Every activation closes Hyouji, clears TempText and rewrites the MokuhyoComment hint in
        ' the current language.
        Hyouji.Close()
        TempText = ""
        If Language = "ENG" Then
            If Mokuteki = 1 Then
                ' With Mokuteki 1, the hint depends on Th(0). A value that is nonzero and under
                ' 1e8 in size gives the magnification text. Zero or 1e8 and above, for example
                ' 1e10, gives the focal-length text.
                If Th(0) <> 0 And System.Math.Abs(Th(0)) < 100000000.0# Then
                    MokuhyoComment.Text = "(Magnification)"
                Else
                    MokuhyoComment.Text = "(E.F.L.)"
                End If
            ElseIf Mokuteki = 2 Then
                MokuhyoComment.Text = "(Magnification)"
            ElseIf Mokuteki = 3 Then
                MokuhyoComment.Text = "(Object-Image Dist.)"
            End If
        Else
            If Mokuteki = 1 Then
                If Th(0) <> 0 And System.Math.Abs(Th(0)) < 100000000.0# Then
                    MokuhyoComment.Text = "(近軸横倍率を指定)"
                Else
                    MokuhyoComment.Text = "(焦点距離を指定)"
                End If
            ElseIf Mokuteki = 2 Then
                MokuhyoComment.Text = "(試算用近軸横倍率を指定)"
            ElseIf Mokuteki = 3 Then
                MokuhyoComment.Text = "(物像間距離を指定)"
            End If
        End If

        ' The first focused field is chosen from Mokuteki, and from KuridasiType when Mokuteki is
        ' 3. Otherwise it is chosen from Gunsu.
        If Mokuteki = 3 And KuridasiType = 0 Then
            Ztarget.Focus()
        ElseIf Mokuteki = 3 And KuridasiType = 1 Then
            BariNbr.Focus()
        ElseIf Mokuteki = 2 Or Mokuteki = 4 Then
            BariNbr.Focus()
        Else
            If Mokuteki = 11 And Gunsu = 4 Then
                If FcsNbr.Enabled Then
                    FcsNbr.Focus()
                Else
                    ObjGiven.Focus()
                End If
                ' This early exit also skips the TutorialFlag block below, so UpdateTh is left
                ' unchanged for Mokuteki 11 with Gunsu 4.
                Exit Sub
            End If
            If Gunsu = 2 Then BariNbr.Focus()
            If Gunsu = 3 Then FcsNbr.Focus()
            If Gunsu = 4 Then FcsNbr.Focus()
        End If

        ' In tutorial mode, UpdateTh is hidden for Mokuteki 2 and disabled for Mokuteki 1, 3 and
        ' 4.
        If TutorialFlag Then
            If Mokuteki = 2 Then
                UpdateTh.Visible = False
            ElseIf Mokuteki = 1 Or Mokuteki = 3 Or Mokuteki = 4 Then
                UpdateTh.Enabled = False
            End If

        End If

    End Sub

    Private Sub Tansaku_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim i As Short
        Dim j As Short

        Dim fi As New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        ' The help file is looked for in an hlp folder next to the running executable.
        HelpProvider1.HelpNamespace = fi.Directory.FullName & "\hlp\MIVIRO.chm"

        Me.Text = String.Empty
        ' Integer fields start at width 5 and real fields at width 16, the same widths the
        ' handlers pad to.
        FcsNbr.Text = RSet(0.ToString("0"), 5)
        BariNbr.Text = RSet(0.ToString("0"), 5)
        CompeNbr.Text = RSet(0.ToString("0"), 5)
        ObjGiven.Text = RSet(0.0#.ToString("0.000000"), 16)
        BfGiven.Text = RSet(0.0#.ToString("0.000000"), 16)
        Ztarget.Text = RSet(0.0#.ToString("0.000000"), 16)
        MoveStepNbr.Text = RSet(0.ToString("0"), 5)
        MoveAutoFlag = 0

        ' Only rows 1 to LimDataMemory are cleared. Row 0 holds the current result that
        ' MemoryHozon copies. MaxDataMemory = 0 means no row is stored.
        For i = 1 To LimDataMemory
            For j = 1 To 12
                DataMemory(i, j) = 0.0#
            Next j
        Next i
        MaxDataMemory = 0

        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        ' The form is placed at the offset from MIVIRO that FormClosed saved in OutTAY and OutTAX
        ' last time.
        Me.Top = MIVIRO.Top + OutTAY
        Me.Left = MIVIRO.Left + OutTAX

        ' MIVIRO, and LensDrawG when drawn, are disabled while this form is open. FormClosed
        ' re-enables them.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = False
        End If

        Me.TopMost = True
    End Sub

    Private Sub Tansaku_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.LostFocus
    End Sub

    Private Sub Tansaku_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' The current offset from MIVIRO is saved here so the next Load reopens the form in the
        ' same relative place.
        OutTAY = Me.Top - MIVIRO.Top
        OutTAX = Me.Left - MIVIRO.Left

        LensMoveG.Close()

        ' While Hyouji is visible, the handler stops here. MIVIRO stays disabled and MaxDataMemory
        ' keeps its count.
        If Hyouji.Visible Then Exit Sub

        Hyouji.Close()
        MaxDataMemory = 0

        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True

        ' Focus goes back to the Lens grid cell at LDcol and LDrow.
        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
        MIVIRO.Lens.Focus()

    End Sub

    Private Sub MemoryHozon_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MemoryHozon.Click
        Dim i As Short
        Dim j As Short
        Dim FlagA, FlagB, FlagC, FlagD, FlagE As Boolean

        ' An empty Kekka image is treated as no result to store.
        If Kekka.Image Is Nothing Then
            If Language = "ENG" Then
                MsgBox("No data saved.", , AppName)
            Else
                MsgBox("データがありません。", , AppName)
            End If
        Else
            ' Row 0 is appended at the next free row; for example, with MaxDataMemory 2 the copy
            ' goes into row 3. No copy is made once LimDataMemory rows are used.
            If MaxDataMemory < LimDataMemory Then
                MaxDataMemory = MaxDataMemory + 1
                j = 12
                For i = 1 To j
                    DataMemory(MaxDataMemory, i) = DataMemory(0, i)
                Next i
            Else
                If Language = "ENG" Then
                    MsgBox("Data storage is full.", , AppName)
                Else
                    MsgBox("データ格納領域が一杯です", , AppName)
                End If
            End If
        End If

        ' Focus returns to a Mokuteki-dependent entry field. For Mokuteki 1, the choice also
        ' depends on Gunsu and on which fields are visible.
        If Mokuteki = 1 Then
            If Gunsu = 3 Then
                BfGiven.Focus()
            ElseIf Gunsu = 4 Then
                If ObjGiven.Visible Then
                    ObjGiven.Focus()
                ElseIf Ztarget.Visible Then
                    Ztarget.Focus()
                End If
            Else
                If Ztarget.Visible Then Ztarget.Focus()
            End If
        End If
        If Mokuteki = 2 Then
            BariNbr.Focus()
        End If
        If Mokuteki = 3 Then
            Ztarget.Focus()
        End If
        If Mokuteki = 4 Then
            BariNbr.Focus()
        End If
    End Sub
End Class
