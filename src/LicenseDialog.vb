Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class LicenseDialog
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pressing the down arrow in the access-number box moves focus to the OK button, so the dialog
    ''' can be used from the keyboard alone.
    ''' </summary>
    Private Sub Access_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Access.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Select Case KeyCode
            Case System.Windows.Forms.Keys.Down
                OKButton.Focus()
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Enter in the access-number box moves focus to OK instead of submitting. The character is
    ''' then written back unchanged, and a character code of zero is marked handled so the box drops
    ''' it.
    ''' </summary>
    Private Sub Access_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Access.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case Chr(KeyAscii)
            Case vbCr
                OKButton.Focus()
            Case Else
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' End stops the whole application, not just this dialog, so closing without a valid number
    ''' leaves the program.
    ''' </summary>
    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        End
    End Sub

    ''' <summary>
    ''' MIVIRO stays disabled while this dialog is active. FormClosed is the only place here that
    ''' enables it again.
    ''' </summary>
    Private Sub LicenseDialog_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        MIVIRO.Enabled = False
    End Sub

    ''' <summary>
    ''' Whenever the form itself gets focus, focus moves to the access-number box.
    ''' </summary>
    Private Sub LicenseDialog_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.GotFocus
        Access.Focus()
    End Sub

    ''' <summary>
    ''' Builds a read-only summary from the host ID, the three user info lines and a program label.
    ''' Only EX, BX and EB add a label line. AccessEntryCount is reset so each load allows three
    ''' failed entries.
    ''' </summary>
    Private Sub LicenseDialog_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If Language = "ENG" Then
            Me.Text = "Access Number Setting"
            Label1.Text = "User ID"
            yu.Text = "Enter Access Number"
            OKButton.Text = "OK"
            CancelButton_Renamed.Text = "Close"
        End If
        'This is to set the license dialog
        Dim Strg As Object = "Host ID : " & USBserial & vbCrLf
        Strg = Strg & UserInfo1 & vbCrLf
        Strg = Strg & UserInfo2 & vbCrLf
        Strg = Strg & UserInfo3 & vbCrLf
        If ProgType = "EX" Then
            Strg = Strg & "Program : Extended" & vbCrLf
        ElseIf ProgType = "BX" Then
            Strg = Strg & "Program : English UI" & vbCrLf
        ElseIf ProgType = "EB" Then
            Strg = Strg & "Program : English UI & Extended" & vbCrLf
        Else

        End If
        UserID.Text = CStr(Strg)
        UserID.Enabled = False
        AccessEntryCount = 0
        ' Keeps the dialog above the main window until it is closed.
        Me.TopMost = True
    End Sub

    ''' <summary>
    ''' Runs after either Close call below and undoes the disabling done in Activated.
    ''' </summary>
    Private Sub LicenseDialog_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        MIVIRO.Enabled = True
        MIVIRO.Hide()
        MIVIRO.Visible = True
    End Sub

    Private Sub OKbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        'Update or create Nosfi file
        If DLLflag = 1 Then

            Dim LoginString As Object = UCase(Access.Text)
            Dim writeNosfi As New CheckDrive.Common
            ' Only return codes 0 and 1 get a response. For 2 or 3 the dialog stays open with no
            ' message.
            Dim RetVal As Short = writeNosfi.OpenNosfiFile(USBserial, LoginString, UserInfo1, UserInfo2, UserInfo3, TermDates1, TermDates2, BaseDateV, IssueDateV, TermLimitV, ProgType, ProgTypeRan, MnuZm)
            'RetVal = 0 Nosfi file read successful
            'RetVal = 1 Need to re-enter Access No.
            'RetVal = 2 can't deploy this system
            'RetVal = 3 Nosfi file doesn't exist
            If RetVal = 0 Then
                Dim wriNosfi As New CheckDrive.Common
                ' A second Common instance saves the checked data before the dialog closes.
                wriNosfi.WriteNosfiData(USBserial, LoginString, UserInfo1, UserInfo2, UserInfo3, TermDates1, TermDates2, BaseDateV, IssueDateV, TermLimitV, ProgType, ProgTypeRan, MnuZm)
                Close()
            ElseIf RetVal = 1 Then
                If Language = "ENG" Then
                    MsgBox("Invalid Access Number.", , AppName)
                Else
                    MsgBox("アクセス番号が正しくありません", , AppName)
                End If
                Access.Focus()
                ' Counts failures. The third failure (count 1, 2, then 3 > 2) ends the program.
                AccessEntryCount = AccessEntryCount + 1
                If AccessEntryCount > 2 Then
                    End
                End If
            End If
            Exit Sub
        End If
        If DLLflag = 1 Then
            Exit Sub
        End If
        'This part does the same thing as Program SETLICENSE except modified Nosfi
        'file writing routine.
        Dim strNoHex4, strNoHex3, strNoHexA, strNoHexB As String
        ' Rebuilds the expected access number from generator values seeded with Cgene and
        ' USBserial. The same seeds give the same string.
        Dim Access1, Access2 As Object
        Dim StartRange As Object = 66666
        Dim EndRange As Object = 999999
        Access1 = UCase(Access.Text)
        Rnd(Cgene)
        Randomize(USBserial * 0.6)
        ' Each chunk is Int(-933332*r + 999999), so it falls between 66667 and 999999, for example
        ' F423F when r is 0. Each chunk is always five hex digits, which makes the expected number
        ' 20 characters long. The typed value must match it exactly after upper-casing.
        strNoHex3 = Hex(Int(((StartRange - EndRange) + 1) * Rnd(USBserial * 0.5) + EndRange))
        strNoHexA = Hex(Int(((StartRange - EndRange) + 1) * Rnd(USBserial * 0.5) + EndRange))
        strNoHex4 = Hex(Int(((StartRange - EndRange) + 1) * Rnd(USBserial * 0.5) + EndRange))
        strNoHexB = Hex(Int(((StartRange - EndRange) + 1) * Rnd(USBserial * 0.5) + EndRange))
        Access2 = strNoHex3 & strNoHexA & strNoHex4 & strNoHexB
        If Access2 = Access1 Then 'Write Nosfi file
            ' File number 88 is written in binary in this exact field order, so anything reading
            ' the file must use the same order. The two term values are differences computed from
            ' the date values just before they are written.
            FileOpen(88, "nosfi", OpenMode.Binary, OpenAccess.Write)
            FilePutObject(88, UserInfo1)
            TermDates1 = IssueDateV - BaseDateV
            FilePutObject(88, TermDates1)
            FilePutObject(88, UserInfo2)
            FilePutObject(88, Access1)
            TermDates2 = TermLimitV - IssueDateV
            FilePutObject(88, TermDates2)
            FilePutObject(88, UserInfo3)
            FilePutObject(88, ProgTypeRan)
            FileClose(88)
            Me.Close()
        Else
            If Language = "ENG" Then
                MsgBox("Invalid Access Number.", , AppName)
            Else
                MsgBox("アクセス番号が正しくありません", , AppName)
            End If
            Access.Focus()
            ' Uses the same three-failure limit as the path above, so both paths end the program
            ' on the third wrong entry.
            AccessEntryCount = AccessEntryCount + 1
            If AccessEntryCount > 2 Then
                End
            End If
        End If

    End Sub
End Class
