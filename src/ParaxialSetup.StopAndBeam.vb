' Partial code for the paraxial setup dialog. FieldSet turns whichever field quantity is chosen
' (semi field angle, object height or image height) into the other two, writes them to their text
' boxes, and stores them back into the shared temp values. The stop-surface and
' entrance-beam-radius boxes share one edit cycle: Enter saves the text in Tag, keys are passed to
' InpInt/InpFloat, and Enter or Leave commits only while TempText is non-empty, then calls
' AstopSet or ApertSet. Load and FormClosed disable and re-enable the main MIVIRO form and keep
' the dialog's offset from it between openings.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class ParaxialSetup

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Picks the field mode when tempSysFieldSpec is 0, derives the other field values from the
    ''' chosen one through the chief-ray distance tempSysObj + tempEntPupil, and formats each result
    ''' the same way. Tan and Atan work in radians, so angles are converted with Rad.
    ''' </summary>
    Private Sub FieldSet()

        Dim Rad As Double
        Dim tempval As Object
        Rad = 3.14159265358979
        ' An object distance of 1e8 or more switches to angle mode 1, because there an angle is
        ' the usable input; a nearer object uses height mode 2.
        If tempSysFieldSpec = 0 Then
            If tempSysObj >= 100000000.0# Then
                tempSysFieldSpec = 1
            Else
                tempSysFieldSpec = 2
            End If
        End If
        If tempSysFieldSpec = 1 Then

            ' Mode 1 derives object height from the angle. Example: distance sum 100 and 10
            ' degrees give -(100 × tan 10°), which is about -17.633 mm.
            tempval = -(tempSysObj + tempEntPupil) * Math.Tan(tempFANG * Rad / 180)

            ' Values of 1e5 or more in magnitude, or below 1e-5 (zero included), are shown in
            ' exponent form; all others get six fixed decimals.
            If Math.Abs(tempval) >= 100000.0# Or Math.Abs(tempval) < 0.00001 Then
                ObjectHeight.Text = VB6.Format(tempval, "0.000000E+00")
            Else
                ObjectHeight.Text = VB6.Format(tempval, "#####0.000000")
            End If
            ' The sixteen @ placeholders right-align the formatted number in a 16-character field.
            ObjectHeight.Text = VB6.Format(ObjectHeight.Text, "@@@@@@@@@@@@@@@@")
            tempSCY0 = tempval
            ' The Gauss image height is the object height scaled by the system magnification.
            tempval = tempSCY0 * tempSysMag
            If Math.Abs(tempval) >= 100000.0# Or Math.Abs(tempval) < 0.00001 Then
                GaussImHeight.Text = VB6.Format(tempval, "0.000000E+00")
            Else
                GaussImHeight.Text = VB6.Format(tempval, "#####0.000000")
            End If
            GaussImHeight.Text = VB6.Format(GaussImHeight.Text, "@@@@@@@@@@@@@@@@")
            tempImgHT = tempval
        ElseIf tempSysFieldSpec = 2 Then
            '画角による物体高さ
            tempval = -Math.Atan(tempSCY0 / (tempSysObj + tempEntPupil)) * 180.0# / Rad

            If Math.Abs(tempval) >= 100000.0# Or Math.Abs(tempval) < 0.00001 Then
                SemiFieldAngle.Text = VB6.Format(tempval, "0.000000E+00")
            Else
                SemiFieldAngle.Text = VB6.Format(tempval, "#####0.000000")
            End If
            SemiFieldAngle.Text = VB6.Format(SemiFieldAngle.Text, "@@@@@@@@@@@@@@@@")
            tempFANG = tempval
            tempval = tempSCY0 * tempSysMag
            If Math.Abs(tempval) >= 100000.0# Or Math.Abs(tempval) < 0.00001 Then
                GaussImHeight.Text = VB6.Format(tempval, "0.000000E+00")
            Else
                GaussImHeight.Text = VB6.Format(tempval, "#####0.000000")
            End If
            GaussImHeight.Text = VB6.Format(GaussImHeight.Text, "@@@@@@@@@@@@@@@@")
            tempImgHT = tempval
        ElseIf tempSysFieldSpec = 3 Then
            '物体高さによる画角
            tempval = tempImgHT / tempSysMag
            If Math.Abs(tempval) >= 100000.0# Or Math.Abs(tempval) < 0.00001 Then
                ObjectHeight.Text = VB6.Format(tempval, "0.000000E+00")
            Else
                ObjectHeight.Text = VB6.Format(tempval, "#####0.000000")
            End If
            ObjectHeight.Text = VB6.Format(ObjectHeight.Text, "@@@@@@@@@@@@@@@@")
            tempSCY0 = tempval
            ' Same angle formula as mode 2, applied to the object height just recovered from the
            ' image height.
            tempval = -Math.Atan((tempSCY0) / (tempSysObj + tempEntPupil)) * 180.0# / Rad
            If Math.Abs(tempval) >= 100000.0# Or Math.Abs(tempval) < 0.00001 Then
                SemiFieldAngle.Text = VB6.Format(tempval, "0.000000E+00")
            Else
                SemiFieldAngle.Text = VB6.Format(tempval, "#####0.000000")
            End If
            SemiFieldAngle.Text = VB6.Format(SemiFieldAngle.Text, "@@@@@@@@@@@@@@@@")
            tempFANG = tempval
        End If
    End Sub

    Private Sub AstopNbr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AstopNbr.Click
        ' Moving the caret and then selecting all means a click highlights the whole number, so
        ' typing replaces it.
        AstopNbr.SelectionStart = AstopNbr.TextLength
        AstopNbr.SelectAll()
    End Sub

    Private Sub AstopNbr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AstopNbr.Enter
        AstopNbr.SelectionStart = AstopNbr.TextLength
        ' Saves the text on entry so that Escape in KeyUp can restore it.
        AstopNbr.Tag = AstopNbr.Text
        AstopNbr.SelectAll()
    End Sub

    Private Sub AstopNbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles AstopNbr.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        'トレランス 矢印キー  OK
        If KeyCode = System.Windows.Forms.Keys.Up Then
            '上カーソル
            P_SysMag.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            '下カーソル
            If P_EntPupil.Enabled Then
                P_EntPupil.Focus()
            Else
                ParaSetButton.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            If SemiFieldAngle.Enabled Then
                SemiFieldAngle.Focus()
            Else
                ObjectHeight.Focus()
            End If
        Else
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Closing the form also raises FormClosed, which restores the main form and saves the dialog
    ''' position.
    ''' </summary>
    Private Sub CloseButton_Click()
        Me.Close()
        MIVIRO.Enabled = True
    End Sub

    Private Sub AstopNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AstopNbr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim inpval As Object
        Dim ic As String = Chr(KeyAscii)
        Const cc As String = vbBack

        Const cr As String = Chr(13)
        Dim nbr As Integer

        ' A non-empty TempText means an edit is pending, so Enter commits it. Enter with no
        ' pending edit is only swallowed.
        If ic = cr And Not TempText = "" Then
            '数字
            inpval = tempASTOP
            nbr = Val(AstopNbr.Text)
            ' Valid stop numbers run from 1 to Msurf - 1; with Msurf = 10 that is 1 to 9. Val
            ' returns 0 for empty or non-numeric text, so such input is rejected, and tempASTOP is
            ' left unchanged.
            If nbr < 1 Or nbr > Msurf - 1 Then
                If Language = "ENG" Then
                    MsgBox("Invalid STOP surface number.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("絞り面番号が不適切です", MsgBoxStyle.OkOnly, AppName)
                End If
                AstopNbr.Focus()
                eventArgs.Handled = True
                Exit Sub
            Else
                tempASTOP = nbr
                AstopSet()
                TempText = ""
                ' RSet right-aligns the committed number in five characters, for example "    3".
                AstopNbr.Text = RSet(nbr.ToString("0"), 5)
                eventArgs.Handled = True
                AstopNbr.SelectAll()
            End If
        ElseIf ic = cr And TempText = "" Then
            '数字
            eventArgs.Handled = True
        Else
            '数字
            InpInt(AstopNbr, 5, ic)
            eventArgs.Handled = True
            AstopNbr.SelectionStart = AstopNbr.TextLength
        End If

    End Sub

    Private Sub AstopNbr_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AstopNbr.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Escape restores the text saved by the Enter handler.
            AstopNbr.Text = AstopNbr.Tag
            AstopNbr.SelectAll()
        End If
    End Sub

    Private Sub AstopNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AstopNbr.Leave
        Dim nbr As Integer
        ' Leaving the box commits a pending edit with the same range check as Enter, but a failed
        ' check pulls focus back into the box.
        nbr = Val(AstopNbr.Text)
        If Not TempText = "" Then
            Dim inpval As Object
            inpval = tempASTOP
            If nbr < 1 Or nbr > Msurf - 1 Then
                If Language = "ENG" Then
                    MsgBox("Invalid STOP surface number.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("絞り面番号が不適切です", MsgBoxStyle.OkOnly, AppName)
                End If
                AstopNbr.Focus()
            Else
                tempASTOP = nbr
                AstopSet()
                TempText = ""
                AstopNbr.Text = RSet(nbr.ToString("0"), 5)
            End If
        ElseIf TempText = "" Then
        End If
    End Sub

    Private Sub EntBeamRad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntBeamRad.Click
        EntBeamRad.SelectionStart = EntBeamRad.TextLength
        EntBeamRad.SelectAll()
    End Sub

    Private Sub EntBeamRad_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntBeamRad.Enter
        EntBeamRad.SelectionStart = EntBeamRad.TextLength
        EntBeamRad.Tag = EntBeamRad.Text
        EntBeamRad.SelectAll()
    End Sub

    Private Sub EntBeamRad_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles EntBeamRad.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        'ＮＡ  OK
        If KeyCode = System.Windows.Forms.Keys.Down Then
            '下カーソル
            If ObjectNA.Enabled Then
                ObjectNA.Focus()
            Else
                ImageNA.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            P_SysMag.Focus()
        Else
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub EntBeamRad_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EntBeamRad.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim inpval As Object
        Dim ic As String = Chr(KeyAscii)
        Const cr As String = Chr(13)

        ' TempText is cleared before the value is parsed, so this edit is committed only once.
        If ic = cr And Not TempText = "" Then
            TempText = ""
            inpval = tempSAY1
            Dim [clng] As Double = Val(EntBeamRad.Text)
            ' The radius is forced positive: -2.5 becomes 2.5, and 0 (also the result of
            ' unreadable text) becomes 1.0.
            If [clng] < 0 Then
                tempSAY1 = Math.Abs([clng])
            ElseIf [clng] = 0 Then
                tempSAY1 = 1.0#
            ElseIf [clng] > 0 Then
                tempSAY1 = [clng]
            End If
            ' Entering a beam radius makes it the aperture specification. The asterisk in Mk1
            ' marks it as the active choice among the four markers.
            tempSysApertureSpec = 1
            Mk1.Text = "*"
            MK2.Text = ""
            MK3.Text = ""
            MK4.Text = ""
            If Math.Abs(tempSAY1) >= 100000.0# Or Math.Abs(tempSAY1) < 0.00001 Then
                EntBeamRad.Text = VB6.Format(tempSAY1, "0.000000E+00")
            Else
                EntBeamRad.Text = VB6.Format(tempSAY1, "#####0.000000")
            End If
            EntBeamRad.Text = VB6.Format(EntBeamRad.Text, "@@@@@@@@@@@@@@@@")
            ' ApertSet runs after tempSAY1 and the mode flag are updated, so it sees the new
            ' radius.
            ApertSet()
            eventArgs.Handled = True
            EntBeamRad.SelectAll()
        ElseIf ic = cr And TempText = "" Then
            '数字
            eventArgs.Handled = True
        Else
            '数字
            InpFloat(EntBeamRad, 16, ic, 0)
            eventArgs.Handled = True
            EntBeamRad.SelectionStart = EntBeamRad.TextLength
        End If

    End Sub

    Private Sub EntBeamRad_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EntBeamRad.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            EntBeamRad.Text = EntBeamRad.Tag
            EntBeamRad.SelectAll()
        End If
    End Sub

    Private Sub EntBeamRad_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EntBeamRad.Leave
        ' Same commit as Enter in KeyPress, done when focus leaves with an edit pending.
        If Not TempText = "" Then
            Dim inpval As Object
            TempText = ""
            inpval = tempSAY1
            Dim [clng] As Double = Val(EntBeamRad.Text)
            If [clng] < 0 Then
                tempSAY1 = Math.Abs([clng])
            ElseIf [clng] = 0 Then
                tempSAY1 = 1.0#
            ElseIf [clng] > 0 Then
                tempSAY1 = [clng]
            End If
            tempSysApertureSpec = 1
            Mk1.Text = "*"
            MK2.Text = ""
            MK3.Text = ""
            MK4.Text = ""
            If Math.Abs(tempSAY1) >= 100000.0# Or Math.Abs(tempSAY1) < 0.00001 Then
                EntBeamRad.Text = VB6.Format(tempSAY1, "0.000000E+00")
            Else
                EntBeamRad.Text = VB6.Format(tempSAY1, "#####0.000000")
            End If
            EntBeamRad.Text = VB6.Format(EntBeamRad.Text, "@@@@@@@@@@@@@@@@")
            ApertSet()
        ElseIf TempText = "" Then
        End If
    End Sub

    Private Sub ParaxialSetup_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Runs on every activation, not only the first, so SysMagSetIni is re-applied each time
        ' the dialog regains focus.
        SysMagSetIni()
    End Sub

    Private Sub ParaxialSetup_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The help file is looked up in the hlp folder beside the executable. Keyword 12001 is
        ' used as the topic ID, because of the TopicId navigator.
        Dim APPDIR As New IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        '       HelpProviderの設定
        '        ↓を付け加える。自動的にhlpフォルダに置かれる
        HelpProvider1.HelpNamespace = APPDIR.Directory.FullName & "\hlp\MIVIRO.chm"
        HelpProvider1.SetHelpNavigator(CType(Me, System.Windows.Forms.Control), System.Windows.Forms.HelpNavigator.TopicId)
        '↓この数字がコンテクストＩＤとなる
        HelpProvider1.SetHelpKeyword(CType(Me, System.Windows.Forms.Control), "12001")
        ' The main form and, if a lens drawing exists, the drawing window are disabled while the
        ' dialog is open, so the dialog acts as modal. FormClosed re-enables them.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False

        Me.TopMost = True
        ' Manual start position lets the stored offsets OutPSY and OutPSX place the dialog
        ' relative to the main form.
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Top = MIVIRO.Top + OutPSY
        Me.Left = MIVIRO.Left + OutPSX
        '日本語環境設定
        If Language = "ENG" Then
            Me.Text = "Paraxial Setup"
            Label7.Text = "System Aperture "
            EntBeamRadLabel.Text = "Ent Beam Radius (mm)"
            Label3.Text = "Object NA"
            ImageNALabel.Text = "Image NA"
            WorkFnbrLabel.Text = "Working F-Nbr"
            Label8.Text = "Field of View"
            SemiFieldAngleLabel.Text = "Semi Field Angle (Deg)"
            ObjectHeightLabel.Text = "Object Height (mm)"
            GaussImHeightLabel.Text = "Gauss Image Height (mm)"
            Label4.Text = "System Conjugate"
            Label6.Text = "Magnification"
            Label11.Text = "Object Distance"
            Label12.Text = "Image Distance"
            Label9.Text = "Front Principal Point"
            Label10.Text = "Back Proncipal Point"
            Label2.Text = "Aperture Stop Position"
            Label1.Text = "Stop Surface Number"
            Label5.Text = "Ent Pupil Position"
            Label13.Text = "Exit Pupil Position"
            ParaSetButton.Text = "Set(Update)"
            ParaCloseButton.Text = "Close(Not Update)"
            HelpButton.Text = "Help"

        End If
    End Sub

    Private Sub ParaxialSetup_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the dialog's offset from the main form so the next Load reopens it in the same
        ' relative place.
        OutPSY = Me.Top - MIVIRO.Top
        OutPSX = Me.Left - MIVIRO.Left
        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
        ' Returns focus to the main form's Lens control.
        MIVIRO.Lens.Focus()
    End Sub

    Private Sub GaussImHeight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GaussImHeight.Click
        ' Same select-all-on-click behaviour as the other numeric boxes.
        GaussImHeight.SelectionStart = GaussImHeight.TextLength
        GaussImHeight.SelectAll()
    End Sub

    Private Sub GaussImHeight_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GaussImHeight.Enter
        GaussImHeight.SelectionStart = GaussImHeight.TextLength
        ' Saves the current text in Tag, as the other boxes do on entry.
        GaussImHeight.Tag = GaussImHeight.Text
        GaussImHeight.SelectAll()
    End Sub
End Class
