' Collects a refractive index for each wavelength of a user glass, one text box per wavelength,
' and writes them into the lens data when Set is pressed. Load shows rows 1 through Nwave, taking
' wavelengths from WaveLen and the starting text from RN1text to RN5text. Every box shares the
' same focus, Escape and arrow-key handling, and typed characters go through DEFINI.InpFloat
' instead of into the box directly. Set rejects any negative entry among the shown rows, then
' copies each value into Rn and the MIVIRO.Lens grid for row TempRow, using the sign of the row
' above. Conrady fills rows 4 and 5 from the first three rows, while Cancel or the Close menu put
' WorkName back into the grid and GLname. TempRow, TempCol and WorkName are read here but never
' set, so the caller must set them first.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO '必要

''' <summary>
''' Dialog for entering a user glass's refractive index at up to Nwave wavelengths (at most five
''' boxes). Set writes signed values into Rn and the MIVIRO.Lens grid for row TempRow. Cancel or Close
''' puts WorkName back.
''' </summary>
Public Class UserRnInput
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clicking selects the whole entry, so the next key acts on all of it.
    ''' </summary>
    Private Sub Rn1box_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rn1box.Click
        Rn1box.SelectionStart = Rn1box.TextLength
        Call Rn1box.SelectAll()
    End Sub

    ''' <summary>
    ''' The text present when the box gains focus is saved in Tag; KeyUp puts it back on Escape, so
    ''' Escape undoes every change made since focus arrived, not just the last key.
    ''' </summary>
    Private Sub Rn1box_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rn1box.Enter
        Rn1box.SelectionStart = Rn1box.TextLength
        Rn1box.Tag = Rn1box.Text
        Call Rn1box.SelectAll()
    End Sub

    ''' <summary>
    ''' Down goes to box 2 when Nwave is at least 2 and otherwise straight to the Set button, so
    ''' focus never lands on a row that Load left hidden. Up does nothing here because box 1 is the
    ''' first row; any other key is marked handled.
    ''' </summary>
    Private Sub Rn1box_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Rn1box.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Down Then
            If DEFINI.Nwave >= 2 Then
                Rn2box.Focus()
            Else
                SetteiButton.Focus()
            End If
        Else
            If KeyCode = System.Windows.Forms.Keys.Up Then Exit Sub
            e.Handled = 1
        End If
    End Sub
    ''' <summary>
    ''' Enter normalises the text; every other character is passed to DEFINI.InpFloat and then
    ''' swallowed, so the box text changes only through that routine or through this formatting.
    ''' </summary>
    Private Sub Rn1box_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Rn1box.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim CR As String
        Dim KeyStr As String = Chr(KeyAscii)
        Dim rn As Double

        CR = vbCr
        If KeyStr = CR Then ' CR Check !!
            ' Clearing TempText keeps the Leave handler from formatting the same text a second
            ' time.
            TempText = ""
            ' Val reads only the leading number, so text it cannot read becomes 0 and is shown as
            ' 0.000000.
            rn = Val(Rn1box.Text)
            ' Zero is tested first so that it is not caught by the below-0.00001 test and shown as
            ' 0.000000E+00.
            If rn = 0 Then
                Rn1box.Text = VB6.Format(rn, "#####0.000000")
            ElseIf Math.Abs(rn) >= 100000 Or Math.Abs(rn) < 0.00001 Then
                Rn1box.Text = VB6.Format(rn, "0.000000E+00")
            Else
                Rn1box.Text = VB6.Format(rn, "#####0.000000")
            End If
            ' Each @ is a character placeholder filled from the right, so the result is
            ' right-aligned in 16 characters; 1.516800 gets eight leading spaces.
            Rn1box.Text = VB6.Format(Rn1box.Text, "@@@@@@@@@@@@@@@@")
            ' Zeroing KeyAscii makes the code below mark the event handled, so the carriage return
            ' itself is never inserted.
            KeyAscii = 0
        Else
            ' InpFloat receives the box, 16 and the key as text; KeyAscii is cleared afterwards
            ' whatever it did, so the TextBox never inserts the key itself.
            Call DEFINI.InpFloat(Rn1box, 16, KeyStr, 0)
            KeyAscii = 0
        End If

        e.KeyChar = Chr(KeyAscii)
        ' KeyAscii is always 0 by this point, so this branch always runs: the key is consumed and
        ' the caret ends up at the end of the text.
        If KeyAscii = 0 Then
            e.Handled = True
            Rn1box.SelectAll()
            Rn1box.SelectionStart = Rn1box.TextLength
        End If

    End Sub
    ''' <summary>
    ''' Escape brings back the text the Enter handler saved in Tag.
    ''' </summary>
    Private Sub Rn1box_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Rn1box.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Rn1box.Text = Rn1box.Tag
            Rn1box.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' On leaving, the box is reformatted with the same rules as Enter, but only while TempText is
    ''' non-empty; Enter and this handler both empty it, so text already formatted by Enter is left
    ''' as it is.
    ''' </summary>
    Private Sub Rn1box_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rn1box.Leave
        Dim rn As Double

        If TempText <> "" Then
            TempText = ""
            rn = Val(Rn1box.Text)
            ' The 0.000000 pattern gives the same text for zero as the Enter handler's
            ' #####0.000000.
            If rn = 0 Then
                Rn1box.Text = VB6.Format(rn, "0.000000")
            ElseIf Math.Abs(rn) >= 100000 Or Math.Abs(rn) < 0.00001 Then
                Rn1box.Text = VB6.Format(rn, "0.000000E+00")
            Else
                Rn1box.Text = VB6.Format(rn, "0.000000")
            End If
            Rn1box.Text = VB6.Format(Rn1box.Text, "@@@@@@@@@@@@@@@@")
        Else
        End If

    End Sub

    Private Sub Rn2box_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rn2box.Click
        Rn2box.SelectionStart = Rn2box.TextLength
        Call Rn2box.SelectAll()
    End Sub

    Private Sub Rn2box_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rn2box.Enter
        Rn2box.SelectionStart = Rn2box.TextLength
        Rn2box.Tag = Rn2box.Text
        Call Rn2box.SelectAll()
    End Sub

    ''' <summary>
    ''' This follows the same rules as box 1, one row further down: Down reaches box 3 only when
    ''' Nwave is at least 3, and Up returns to box 1.
    ''' </summary>
    Private Sub Rn2box_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Rn2box.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Down Then
            If DEFINI.Nwave >= 3 Then
                Rn3box.Focus()
            Else
                SetteiButton.Focus()
            End If
        Else
            If KeyCode = System.Windows.Forms.Keys.Up Then
                Rn1box.Focus()
            Else
                e.Handled = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' This uses the same Enter formatting and InpFloat routing as box 1, applied to box 2.
    ''' </summary>
    Private Sub Rn2box_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Rn2box.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim CR As String
        Dim KeyStr As String = Chr(KeyAscii)
        Dim rn As Double

        CR = vbCr
        If KeyStr = CR Then ' CR Check !!
            TempText = ""
            rn = Val(Rn2box.Text)
            If rn = 0 Then
                Rn2box.Text = VB6.Format(rn, "#####0.000000")
            ElseIf Math.Abs(rn) >= 100000 Or Math.Abs(rn) < 0.00001 Then
                Rn2box.Text = VB6.Format(rn, "0.000000E+00")
            Else
                Rn2box.Text = VB6.Format(rn, "#####0.000000")
            End If
            Rn2box.Text = VB6.Format(Rn2box.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            Call DEFINI.InpFloat(Rn2box, 16, KeyStr, 0)
            KeyAscii = 0
        End If

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
            Rn2box.SelectAll()
            Rn2box.SelectionStart = Rn2box.TextLength
        End If
    End Sub
    Private Sub Rn2box_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Rn2box.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Rn2box.Text = Rn2box.Tag
            Rn2box.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' This is the same guarded reformat as box 1, run when box 2 loses focus.
    ''' </summary>
    Private Sub Rn2box_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rn2box.Leave
        Dim rn As Double

        If TempText <> "" Then
            TempText = ""
            rn = Val(Rn2box.Text)
            If rn = 0 Then
                Rn2box.Text = VB6.Format(rn, "0.000000")
            ElseIf Math.Abs(rn) >= 100000 Or Math.Abs(rn) < 0.00001 Then
                Rn2box.Text = VB6.Format(rn, "0.000000E+00")
            Else
                Rn2box.Text = VB6.Format(rn, "0.000000")
            End If
            Rn2box.Text = VB6.Format(Rn2box.Text, "@@@@@@@@@@@@@@@@")
        Else
        End If
    End Sub

    Private Sub Rn3box_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rn3box.Click
        Rn3box.SelectionStart = Rn3box.TextLength
        Call Rn3box.SelectAll()
    End Sub

    Private Sub Rn3box_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rn3box.Enter
        Rn3box.SelectionStart = Rn3box.TextLength
        Rn3box.Tag = Rn3box.Text
        Call Rn3box.SelectAll()
    End Sub

    ''' <summary>
    ''' Down goes to box 4 when Nwave is at least 4 and otherwise to Set; Up goes back to box 2.
    ''' </summary>
    Private Sub Rn3box_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Rn3box.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Down Then
            If DEFINI.Nwave >= 4 Then
                Rn4box.Focus()
            Else
                SetteiButton.Focus()
            End If
        Else
            If KeyCode = System.Windows.Forms.Keys.Up Then
                Rn2box.Focus()
            Else
                e.Handled = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' This uses the same Enter formatting and InpFloat routing as box 1, applied to box 3.
    ''' </summary>
    Private Sub Rn3box_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Rn3box.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim CR As String
        Dim KeyStr As String = Chr(KeyAscii)
        Dim rn As Double

        CR = vbCr
        If KeyStr = CR Then ' CR Check !!
            TempText = ""
            rn = Val(Rn3box.Text)
            If rn = 0 Then
                Rn3box.Text = VB6.Format(rn, "#####0.000000")
            ElseIf Math.Abs(rn) >= 100000 Or Math.Abs(rn) < 0.00001 Then
                Rn3box.Text = VB6.Format(rn, "0.000000E+00")
            Else
                Rn3box.Text = VB6.Format(rn, "#####0.000000")
            End If
            Rn3box.Text = VB6.Format(Rn3box.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            Call DEFINI.InpFloat(Rn3box, 16, KeyStr, 0)
            KeyAscii = 0
        End If

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
            Rn3box.SelectAll()
            Rn3box.SelectionStart = Rn3box.TextLength
        End If
    End Sub
    Private Sub Rn3box_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Rn3box.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Rn3box.Text = Rn3box.Tag
            Rn3box.SelectAll()
        End If
    End Sub
    Private Sub Rn3box_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rn3box.Leave
        Dim rn As Double

        If TempText <> "" Then
            TempText = ""
            rn = Val(Rn3box.Text)
            If rn = 0 Then
                Rn3box.Text = VB6.Format(rn, "0.000000")
            ElseIf Math.Abs(rn) >= 100000 Or Math.Abs(rn) < 0.00001 Then
                Rn3box.Text = VB6.Format(rn, "0.000000E+00")
            Else
                Rn3box.Text = VB6.Format(rn, "0.000000")
            End If
            Rn3box.Text = VB6.Format(Rn3box.Text, "@@@@@@@@@@@@@@@@")
        Else
        End If

    End Sub

    Private Sub Rn4box_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rn4box.Click
        Rn4box.SelectionStart = Rn4box.TextLength
        Call Rn4box.SelectAll()
    End Sub

    Private Sub Rn4box_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rn4box.Enter
        Rn4box.SelectionStart = Rn4box.TextLength
        Rn4box.Tag = Rn4box.Text
        Call Rn4box.SelectAll()
    End Sub

    Private Sub Rn4box_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Rn4box.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Down Then
            ' Down reaches box 5 only when Nwave equals 5; otherwise it goes to Set. Up goes back
            ' to box 3.
            If DEFINI.Nwave = 5 Then
                RN5box.Focus()
            Else
                SetteiButton.Focus()
            End If
        Else
            If KeyCode = System.Windows.Forms.Keys.Up Then
                Rn3box.Focus()
            Else
                e.Handled = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' This uses the same Enter formatting and InpFloat routing as box 1, applied to box 4.
    ''' </summary>
    Private Sub Rn4box_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Rn4box.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim CR As String
        Dim KeyStr As String = Chr(KeyAscii)
        Dim rn As Double

        CR = vbCr
        If KeyStr = CR Then ' CR Check !!
            TempText = ""
            rn = Val(Rn4box.Text)
            If rn = 0 Then
                Rn4box.Text = VB6.Format(rn, "#####0.000000")
            ElseIf Math.Abs(rn) >= 100000 Or Math.Abs(rn) < 0.00001 Then
                Rn4box.Text = VB6.Format(rn, "0.000000E+00")
            Else
                Rn4box.Text = VB6.Format(rn, "#####0.000000")
            End If
            Rn4box.Text = VB6.Format(Rn4box.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            Call DEFINI.InpFloat(Rn4box, 16, KeyStr, 0)
            KeyAscii = 0
        End If

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
            Rn4box.SelectAll()
            Rn4box.SelectionStart = Rn4box.TextLength
        End If
    End Sub
    Private Sub Rn4box_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Rn4box.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Rn4box.Text = Rn4box.Tag
            Rn4box.SelectAll()
        End If
    End Sub
    Private Sub Rn4box_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rn4box.Leave
        Dim rn As Double

        If TempText <> "" Then
            TempText = ""
            rn = Val(Rn4box.Text)
            If rn = 0 Then
                Rn4box.Text = VB6.Format(rn, "0.000000")
            ElseIf Math.Abs(rn) >= 100000 Or Math.Abs(rn) < 0.00001 Then
                Rn4box.Text = VB6.Format(rn, "0.000000E+00")
            Else
                Rn4box.Text = VB6.Format(rn, "0.000000")
            End If
            Rn4box.Text = VB6.Format(Rn4box.Text, "@@@@@@@@@@@@@@@@")
        Else
        End If
    End Sub

    Private Sub Rn5box_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RN5box.Click
        RN5box.SelectionStart = RN5box.TextLength
        Call RN5box.SelectAll()
    End Sub

    Private Sub Rn5box_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RN5box.Enter
        RN5box.SelectionStart = RN5box.TextLength
        RN5box.Tag = RN5box.Text
        Call RN5box.SelectAll()
    End Sub

    ''' <summary>
    ''' Box 5 is the last row, so Down always goes to Set and Up returns to box 4.
    ''' </summary>
    Private Sub Rn5box_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RN5box.KeyDown

        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Down Then
            SetteiButton.Focus()
        Else
            If KeyCode = System.Windows.Forms.Keys.Up Then
                Rn4box.Focus()
            Else
                e.Handled = 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' This uses the same Enter formatting and InpFloat routing as box 1, applied to box 5.
    ''' </summary>
    Private Sub Rn5box_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RN5box.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim CR As String
        Dim KeyStr As String = Chr(KeyAscii)
        Dim rn As Double

        CR = vbCr
        If KeyStr = CR Then ' CR Check !!
            TempText = ""
            rn = Val(RN5box.Text)
            If rn = 0 Then
                RN5box.Text = VB6.Format(rn, "#####0.000000")
            ElseIf Math.Abs(rn) >= 100000 Or Math.Abs(rn) < 0.00001 Then
                RN5box.Text = VB6.Format(rn, "0.000000E+00")
            Else
                RN5box.Text = VB6.Format(rn, "#####0.000000")
            End If
            RN5box.Text = VB6.Format(RN5box.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            Call DEFINI.InpFloat(RN5box, 16, KeyStr, 0)
            KeyAscii = 0
        End If

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
            RN5box.SelectAll()
            RN5box.SelectionStart = RN5box.TextLength
        End If
    End Sub

    Private Sub Rn5box_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RN5box.KeyUp

        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            RN5box.Text = RN5box.Tag
            RN5box.SelectAll()
        End If
    End Sub
    Private Sub Rn5box_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RN5box.Leave

        Dim rn As Double

        If TempText <> "" Then
            TempText = ""
            rn = Val(RN5box.Text)
            If rn = 0 Then
                RN5box.Text = VB6.Format(rn, "0.000000")
            ElseIf Math.Abs(rn) >= 100000 Or Math.Abs(rn) < 0.00001 Then
                RN5box.Text = VB6.Format(rn, "0.000000E+00")
            Else
                RN5box.Text = VB6.Format(rn, "0.000000")
            End If
            RN5box.Text = VB6.Format(RN5box.Text, "@@@@@@@@@@@@@@@@")
        Else
        End If
    End Sub

    ''' <summary>
    ''' Prepares the dialog for the glass named in ComAnalysis.UserGlassName. It sets up help,
    ''' position and captions (English when Language is ENG, Japanese otherwise), then the
    ''' wavelength rows.
    ''' </summary>
    Private Sub UserRnInput_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim Note1 As String

        ' カレントの実行ファイルのパス
        Dim appExePath As New FileInfo(Application.ExecutablePath)

        ' The help file path is built from the executable's folder, so MIVIRO.chm has to be in the
        ' hlp folder beside the program.
        Me.HelpProvider1.HelpNamespace = appExePath.Directory.FullName + "\hlp\MIVIRO.chm"
        Me.HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TopicId)
        Me.HelpProvider1.SetHelpKeyword(Me, "2")

        ' Places the dialog 50 pixels below and 100 pixels right of the main MIVIRO form's top-left
        ' corner.
        Me.Top = (MIVIRO.Top + 50)
        Me.Left = (MIVIRO.Left + 100)

        ' check language in use
        If ComAnalysis.Language = "ENG" Then
            Me.Text = "User Glass"
            Me.MenuClose.Text = "Close"
            Me.Conrady.Text = "Conrady"
            Me.MenuHelp.Text = "Help"
            Me.Label2.Text = "    No."
            Me.Label8.Text = " Wavelength(m^-6)"
            Me.Label5.Text = "    Refractive index"
            Me.SetteiButton.Text = "Set"
            Me.CancelButton.Text = "Cancel"

            ' Note1 is built as three lines joined with CR LF and shown in Label00.
            Note1 = "User glass is used to define refractive index indepemdent "
            Note1 = Note1 & vbCrLf & "of manufacturer's catalog. It is distinguished "
            Note1 = Note1 & vbCrLf & "by the name beginning with underscore ' _ ' ."
        Else
            Me.Text = "ユーザ硝材"
            Me.MenuClose.Text = "閉じる"
            Me.Conrady.Text = "Conrady"
            Me.MenuHelp.Text = "ヘルプ"
            Me.Label2.Text = "波長No."
            Me.Label8.Text = "     波長(m^-6)"
            Me.Label5.Text = "    屈折率"
            Me.SetteiButton.Text = "設定"
            Me.CancelButton.Text = "閉じる(取消)"

            Note1 = "ユーザ硝材は、硝材メーカのカタログに拠らず、ユーザ独自に"
            Note1 = Note1 & vbCrLf & "屈折率を指定するために使われ、アンダースコア　'　_　'　で"
            Note1 = Note1 & vbCrLf & "始まる名前を持ちます。"
        End If
        Me.Label00.Text = Note1

        If ComAnalysis.Language = "ENG" Then
            ' The first line of Label0 names the glass taken from UserGlassName.
            Me.Label0.Text = "User Glass : " & ComAnalysis.UserGlassName & vbCrLf & "Input refractive index."
        Else
            Me.Label0.Text = "ユーザ定義硝材: " & ComAnalysis.UserGlassName & vbCrLf & "屈折率を入力指定してください。"
        End If

        ' All five rows are hidden first and then shown one by one up to Nwave, so exactly rows 1
        ' to Nwave end up visible; row 1 is shown whatever Nwave is.
        WvNbr1.Visible = False : Wvl1Label.Visible = False : Rn1box.Visible = False
        WvNbr2.Visible = False : Wvl2Label.Visible = False : Rn2box.Visible = False
        WvNbr3.Visible = False : Wvl3Label.Visible = False : Rn3box.Visible = False
        WvNbr4.Visible = False : Wvl4Label.Visible = False : Rn4box.Visible = False
        WvNbr5.Visible = False : Wvl5Label.Visible = False : RN5box.Visible = False

        WvNbr1.Visible = True : Wvl1Label.Visible = True
        ' Wavelengths are printed with six decimals and left-aligned in 16 characters, so 0.5
        ' shows as 0.500000 followed by eight spaces. The index boxes get RN1text and the rest
        ' right-aligned in 16, matching the padding the key handlers apply.
        Wvl1Label.Text = LSet(ComAnalysis.WaveLen(1).ToString("0.000000"), 16)
        Rn1box.Visible = True
        Rn1box.Text = RSet(ComAnalysis.RN1text, 16)
        If Nwave >= 2 Then
            WvNbr2.Visible = True : Wvl2Label.Visible = True
            Wvl2Label.Text = LSet(ComAnalysis.WaveLen(2).ToString("0.000000"), 16)
            Rn2box.Visible = True
            Rn2box.Text = RSet(ComAnalysis.RN2text, 16)
        End If
        If Nwave >= 3 Then
            WvNbr3.Visible = True : Wvl3Label.Visible = True
            Wvl3Label.Text = LSet(ComAnalysis.WaveLen(3).ToString("0.000000"), 16)
            Rn3box.Visible = True
            Rn3box.Text = RSet(ComAnalysis.RN3text, 16)
        End If
        If Nwave >= 4 Then
            WvNbr4.Visible = True : Wvl4Label.Visible = True
            Wvl4Label.Text = LSet(ComAnalysis.WaveLen(4).ToString("0.000000"), 16)
            Rn4box.Visible = True
            Rn4box.Text = RSet(ComAnalysis.RN4text, 16)
        End If
        If Nwave >= 5 Then
            WvNbr5.Visible = True : Wvl5Label.Visible = True
            Wvl5Label.Text = LSet(ComAnalysis.WaveLen(5).ToString("0.000000"), 16)
            RN5box.Visible = True
            RN5box.Text = RSet(ComAnalysis.RN5text, 16)
        End If
        ' TopMost keeps the dialog above other windows while it is open.
        Me.TopMost = True
        Rn1box.Focus()
    End Sub
    ''' <summary>
    ''' All five boxes are read into RNwork, hidden ones too, but only rows 1 to Nwave are checked
    ''' and written.
    ''' </summary>
    Private Sub SetteiButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SetteiButton.Click
        Dim rval As Double
        Dim i As Short

        ComAnalysis.RNwork(1) = Val(Rn1box.Text)
        ComAnalysis.RNwork(2) = Val(Rn2box.Text)
        ComAnalysis.RNwork(3) = Val(Rn3box.Text)
        ComAnalysis.RNwork(4) = Val(Rn4box.Text)
        ComAnalysis.RNwork(5) = Val(RN5box.Text)

        ' check refractive index value
        For i = 1 To Nwave
            ' The first negative entry stops the whole Set: a message is shown, that box gets
            ' focus and nothing is written to Rn or the grid. Zero passes this check.
            If ComAnalysis.RNwork(i) < 0 Then

                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Invalid value.")
                Else
                    MsgBox("負値の屈折率があります。")
                End If

                If i = 1 Then
                    Rn1box.Focus()
                    Exit Sub
                ElseIf i = 2 Then
                    Rn2box.Focus()
                    Exit Sub
                ElseIf i = 3 Then
                    Rn3box.Focus()
                    Exit Sub
                ElseIf i = 4 Then
                    Rn4box.Focus()
                    Exit Sub
                ElseIf i = 5 Then
                    RN5box.Focus()
                    Exit Sub
                End If
            End If
        Next i

        ' Entries are non-negative here, and the stored sign is copied from the row above. If
        ' Rn(TempRow - 1, i) is positive the value is kept; if it is negative or zero the value is
        ' negated. For example, a row above holding -1.0 and an entry of 1.5168 store -1.5168. Row
        ' TempRow - 1 must therefore exist in Rn.
        For i = 1 To Nwave
            rval = ComAnalysis.RNwork(i)
            ' check sign of refractive index
            If Rn(TempRow - 1, i) > 0 Then
                Rn(TempRow, i) = rval
                ' The index for wavelength i goes into grid column TempCol + 1 + i, so with
                ' TempCol = 2 wavelength 1 lands in column 4.
                MIVIRO.Lens(TempCol + 1 + i, TempRow).Value = LenDot6format(rval)
            Else
                Rn(TempRow, i) = -rval
                MIVIRO.Lens(TempCol + 1 + i, TempRow).Value = LenDot6format(-rval)
            End If
        Next i

        MIVIRO.Lens.Visible = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Undoes the glass-name choice, not the indices. The grid cell at column TempCol and GLname
    ''' for TempRow both get WorkName back, with the grid hidden while the cell changes, and Rn is
    ''' left untouched.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton.Click
        If ComAnalysis.Language = "ENG" Then
            System.Windows.Forms.MessageBox.Show("Specified name canceled.")
        Else
            System.Windows.Forms.MessageBox.Show("硝材指定を取消して元に戻します。")
        End If
        MIVIRO.Lens.Visible = False
        MIVIRO.Lens.Item(TempCol, TempRow).Value = WorkName

        GLname(TempRow) = WorkName
        MIVIRO.Lens.Visible = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Fills boxes 4 and 5 by calling ConradyIndex with the first three wavelengths and their typed
    ''' indices, evaluated at WaveLen(4) and WaveLen(5). Only the box text changes; nothing reaches
    ''' Rn or the grid until Set is pressed.
    ''' </summary>
    Private Sub Conrady_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Conrady.Click

        Dim RN1, RN2, RN3, RN4, RN5 As Double

        ' Only boxes 1 to 3 are read as fit data, with their signs as typed.
        RN1 = Val(Me.Rn1box.Text)
        RN2 = Val(Me.Rn2box.Text)
        RN3 = Val(Me.Rn3box.Text)

        ' With three or fewer wavelengths there is no box 4 or 5 to fill, so only the message is
        ' shown.
        If Nwave <= 3 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Refractive index calculation by Conrady's formula is applied to the wavelength number 4, 5.")
            Else
                MsgBox("Conradyによる屈折率セットは第4波長、第5波長に適用されます。")
            End If
            Me.Rn1box.Focus()
        Else

            If Nwave >= 4 Then
                RN4 = ConradyIndex(WaveLen(1), WaveLen(2), WaveLen(3), RN1, RN2, RN3, WaveLen(4))
                ' The result is right-aligned in 16 characters like the other box text.
                Dim txt As String = LenDot6format(RN4)
                Me.Rn4box.Text = RSet(txt, 16)
            End If
            If Nwave >= 5 Then
                RN5 = ConradyIndex(WaveLen(1), WaveLen(2), WaveLen(3), RN1, RN2, RN3, WaveLen(5))

                Dim txt As String = LenDot6format(RN5)
                Me.RN5box.Text = RSet(txt, 16)
            End If

            Me.Rn1box.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Behaves like the Cancel button: same message, WorkName restored to the grid cell and GLname,
    ''' then the dialog closes.
    ''' </summary>
    Private Sub MenuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuClose.Click

        If ComAnalysis.Language = "ENG" Then
            System.Windows.Forms.MessageBox.Show("Specified name canceled.")
        Else
            System.Windows.Forms.MessageBox.Show("硝材指定を取消して元に戻します。")
        End If
        MIVIRO.Lens.Visible = False
        MIVIRO.Lens.Item(TempCol, TempRow).Value = WorkName

        GLname(TempRow) = WorkName
        MIVIRO.Lens.Visible = True
        Me.Close()
        Exit Sub
    End Sub
    ''' <summary>
    ''' The simulated F1 is answered by the HelpProvider set up in Load, which opens topic 2 of
    ''' MIVIRO.chm.
    ''' </summary>
    Private Sub MenuHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuHelp.Click
        ' F1 key down, then key up
        Win7IntFace.KeybdEvent(112, 0, 0, 0)
        Win7IntFace.KeybdEvent(112, 0, 2, 0)
    End Sub

End Class
