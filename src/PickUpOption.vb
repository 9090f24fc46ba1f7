' Lets the user tie one lens surface's radius, thickness or glass to an earlier reference surface,
' scaled by a coefficient. iPickRTG picks which of the three is edited: 1 is radius, 2 is
' thickness and 3 is glass. While open, the form disables the main window and the drawing window.
' Setup checks the surface number typed in iSurfBox, then PickUpSet copies the scaled values into
' the shared surface arrays. Setup then writes them into the Lens grid with a "P" marker and calls
' ConfirmE. Remove clears the stored pickup for the current surface and blanks its marker.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Imports System.IO
Friend Class PickUpOption
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Records iRefSurf and tempPickCoef (as it stands when Setup is clicked) in the iPickRTG
    ''' column of PickRefSurf/PickCoef, then overwrites the target's data. With coefficient 2 and a
    ''' reference thickness of 5, the target thickness becomes 10.
    ''' </summary>
    Private Sub PickUpSet(ByRef iRefSurf As Object)
        Dim tempstr As String
        Dim Wcol As Short

        ' The target surface is re-read from the Lens grid's current row, so that cell must still
        ' sit on the surface being edited when Setup is clicked.
        iPickSurf = MIVIRO.Lens.CurrentCell.RowIndex()

        PickCoef(iPickSurf, iPickRTG) = tempPickCoef
        PickRefSurf(iPickSurf, iPickRTG) = iRefSurf

        If iPickRTG = 1 Then 'Radius
            ' Radius and cv are both multiplied by the same coefficient.
            Rd(iPickSurf) = tempPickCoef * Rd(iRefSurf)
            cv(iPickSurf) = tempPickCoef * cv(iRefSurf)

            ' Aspheric data is copied only when the reference has IASPV set; otherwise the target
            ' keeps its own IASPV, conic and aspheric terms.
            If IASPV(iRefSurf) <> 0 Then
                IASPV(iPickSurf) = IASPV(iRefSurf)
                Conic(iPickSurf) = Conic(iRefSurf)
                ' The conic is copied unscaled, while the four aspheric coefficients are
                ' multiplied by the coefficient.
                ASPV(iPickSurf, 1) = tempPickCoef * ASPV(iRefSurf, 1)
                ASPV(iPickSurf, 2) = tempPickCoef * ASPV(iRefSurf, 2)
                ASPV(iPickSurf, 3) = tempPickCoef * ASPV(iRefSurf, 3)
                ASPV(iPickSurf, 4) = tempPickCoef * ASPV(iRefSurf, 4)
            End If

        ElseIf iPickRTG = 2 Then 'Thickness
            Th(iPickSurf) = tempPickCoef * Th(iRefSurf)
        ElseIf iPickRTG = 3 Then 'glass
            GLname(iPickSurf) = GLname(iRefSurf)
            ' Every wavelength index from 1 to Nwave is scaled, so a coefficient of 1 copies the
            ' reference glass exactly.
            For Wcol = 1 To Nwave
                Rn(iPickSurf, Wcol) = tempPickCoef * Rn(iRefSurf, Wcol)
            Next
        End If

    End Sub

    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Arrow-key navigation: Up goes to the surface box and Left goes to Remove.
    ''' </summary>
    Private Sub CancelButton_Renamed_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CancelButton_Renamed.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Up Then
            iSurfBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            Reset.Focus()
        End If
    End Sub

    Public Sub Close_Renamed_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Close_Renamed.Click
        Me.Close()
    End Sub

    Private Sub PickUpOption_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim strMessage As String
        Dim di As New IO.FileInfo(Application.ExecutablePath)

        ' The help file is looked up in an hlp folder beside the executable, and the form opens
        ' topic id "2".
        HelpProvider1.HelpNamespace = di.Directory.FullName + "\hlp\MIVIRO.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TopicId)
        HelpProvider1.SetHelpKeyword(Me, "2")

        ' The form is placed at the offset from the main window saved by FormClosed, so it reopens
        ' where it was last left.
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Top = MIVIRO.Top + OutPKY
        Me.Left = MIVIRO.Left + OutPKX
        ' The main window and, if a lens has been drawn, LensDrawG stay disabled until FormClosed
        ' re-enables them.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = False
        End If

        ' Any Language other than "ENG" gets the Japanese captions; for an iPickRTG outside 1 to 3
        ' the message label is left empty.
        If Language = "ENG" Then
            Close_Renamed.Text = "Close"
            Help.Text = "Help"
            Label2.Text = "Referred Srf Nbr"
            SetteiButton.Text = "Setup"
            Reset.Text = "Remove"
            CancelButton_Renamed.Text = "Cancel"
            strMessage = ""
            If iPickRTG = 1 Then 'For suface shape piockup setting
                strMessage = strMessage & "'Surface Shape Pickup' is removed by the [Remove] button below or direct input of the value to the applicable cell in Lens Editor."
            ElseIf iPickRTG = 2 Then 'For suface spacing piockup setting
                strMessage = strMessage & "'Surface Thickness Pickup' is removed by the [Remove] button below or direct input of the value to the applicable cell in Lens Editor."
            ElseIf iPickRTG = 3 Then 'For Glass piockup setting
                strMessage = strMessage & "'Refractive Index Pickup' is removed by the [Remove] button below or direct input of the value to the applicable cell in Lens Editor."
            End If
        Else
            Label2.Text = "参照する面番号"
            SetteiButton.Text = "設 定"
            Reset.Text = "解 除"
            CancelButton_Renamed.Text = "キャンセル"
            strMessage = ""
            If iPickRTG = 1 Then 'For suface shape piockup setting
                strMessage = strMessage & "面形状のピックアップ指定は、下記の[解除]ボタンまたはレンズエディタでの曲率半径欄への直接入力で取消されます。"
            ElseIf iPickRTG = 2 Then 'For suface spacing piockup setting
                strMessage = strMessage & "面間隔のピックアップ指定は、下記の[解除]ボタンまたはレンズエディタでの面間隔欄への直接入力で取消されます。"
            ElseIf iPickRTG = 3 Then
                strMessage = strMessage & "硝材のピックアップ指定は、下記の[解除]ボタンまたはレンズエディタでの硝材欄への直接入力で取消されます。"
            End If
        End If
        Label3.Text = strMessage
    End Sub


    ''' <summary>
    ''' Storing the position relative to the main window lets the dialog follow the main window if
    ''' that window is moved.
    ''' </summary>
    Private Sub PickUpOption_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        OutPKY = Me.Top - MIVIRO.Top
        OutPKX = Me.Left - MIVIRO.Left


        MIVIRO.Enabled = True

        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = True
        End If
    End Sub

    Public Sub Help_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
        ' Sends an F1 press and then a key-up (flag &H2), so HelpProvider1 shows the topic set in
        ' Load.
        Win7IntFace.KeybdEvent(&H70, 0, 0, 0)  'F1-key
        Win7IntFace.KeybdEvent(&H70, 0, &H2, 0)  'F1-key
    End Sub

    Private Sub iSurfBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles iSurfBox.Click
        iSurfBox.SelectAll()
    End Sub


    Private Sub iSurfBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles iSurfBox.Enter
        ' Keeps the text as it was on entry so Escape in KeyUp can restore it.
        iSurfBox.Tag = iSurfBox.Text
        iSurfBox.SelectAll()
    End Sub


    Private Sub iSurfBox_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles iSurfBox.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Down moves to Setup. Every other key is flagged handled here, and typing is dealt with
        ' in KeyPress.
        If KeyCode = System.Windows.Forms.Keys.Down Then
            SetteiButton.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub iSurfBox_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles iSurfBox.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim KeyStr As String = Chr(KeyAscii)
        Dim BS As String = vbBack
        Dim Enter As String = vbCr
        Dim TAB As String = vbTab
        ' Enter or Tab right-aligns the text to five characters with "@@@@@"; for example, "3"
        ' becomes "    3".
        If KeyStr = Enter Or KeyStr = TAB Then
            TempText = ""
            iSurfBox.Text = VB6.Format(iSurfBox.Text, "@@@@@")
            KeyAscii = 0
        Else
            ' Other keys go to InpInt with the limit 4. The character is then cleared, so the box
            ' never inserts a key itself.
            Call InpInt(iSurfBox, 4, KeyStr)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True

            iSurfBox.SelectAll()
        End If
    End Sub

    Private Sub iSurfBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles iSurfBox.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Escape puts back the text saved in Tag by the Enter handler.
            iSurfBox.Text = CStr(iSurfBox.Tag)
            iSurfBox.SelectAll()
        End If
    End Sub

    Private Sub iSurfBox_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles iSurfBox.Leave
        TempText = ""
        ' Applies the same five-character right alignment as Enter and Tab.
        iSurfBox.Text = VB6.Format(iSurfBox.Text, "@@@@@")
    End Sub

    Private Sub SetteiButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SetteiButton.Click
        Dim tempSurf As Short
        Dim tempstr As String
        Dim iSurf As Short
        Dim i As Short
        Dim temp As Double
        Dim Wcol As Short

        ' Val gives 0 for blank or non-numeric text.
        tempSurf = Val(iSurfBox.Text)
        ' Rejects only reference numbers above iPickSurf. A reference equal to iPickSurf passes,
        ' and iPickSurf here is its value from before PickUpSet re-reads it from the grid.
        If iPickSurf < tempSurf Then
            If Language = "ENG" Then
                MsgBox("Surfaces following the current surface cannot be referred by Pickup.", , AppName)
            Else
                MsgBox("ピックアップより後の面番号は参照できません", , AppName)
            End If
            TempText = ""
            iSurfBox.Focus()
            Exit Sub
        End If

        ' And does not short-circuit, so GLname(tempSurf) is read even when the pickup is not for
        ' glass.
        If iPickRTG = 3 And GLname(tempSurf) = "REFL" Then
            If Language = "ENG" Then
                MsgBox("REFL surface can not be referred by Pickup.", , AppName)
            Else
                MsgBox("REFL面は、ピックアップで参照できません。", , AppName)
            End If
            TempText = ""
            iSurfBox.Focus()
            Exit Sub
        End If

        PickUpSet(tempSurf)

        TempText = ""
        ' Closing first runs FormClosed, which re-enables the main window, so the Lens grid can
        ' take focus afterwards.
        Me.Close()
        MIVIRO.Controls("Lens").Focus()

        ' Grid layout: columns 0 and 1 hold the radius and its marker, 2 and 3 the thickness and
        ' its marker, 4 and 5 the glass and its marker, and 5+Wcol the index for each wavelength.
        ' Item takes the column first and then the row.
        If iPickRTG = 1 Then
            temp = Rd(iPickSurf)
            MIVIRO.Lens.Rows(iPickSurf).Cells(0).Value = LenDot6format(temp)
            MIVIRO.Lens.Item(1, iPickSurf).Value = "P"

            Call SetSPcom(iPickSurf)
        ElseIf iPickRTG = 2 Then
            temp = Th(iPickSurf)
            MIVIRO.Lens.Rows(iPickSurf).Cells(2).Value = LenDot6format(temp)
            MIVIRO.Lens.Item(3, iPickSurf).Value = "P"

        ElseIf iPickRTG = 3 Then
            tempstr = GLname(iPickSurf)
            MIVIRO.Lens.Rows(iPickSurf).Cells(4).Value = tempstr
            MIVIRO.Lens.Item(5, iPickSurf).Value = "P"
            For Wcol = 1 To Nwave
                temp = Rn(iPickSurf, Wcol)
                MIVIRO.Lens.Item(5 + Wcol, iPickSurf).Value = LenDot6format(temp)
            Next Wcol
        End If


        ' Both flags start at 0 and are passed by reference. Both branches below put the cursor on
        ' the edited value cell, but only a nonzero Changed re-enables the grid before focusing
        ' it.
        Dim iSide As Short = 0
        Dim Changed As Short = 0
        Call ConfirmE(iSide, Changed)
        If Changed <> 0 Then
            If iPickRTG = 1 Then
                MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(0, iPickSurf)
            End If

            If iPickRTG = 2 Then
                MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(2, iPickSurf)
            End If

            If iPickRTG = 3 Then
                MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(4, iPickSurf)
            End If

            MIVIRO.Lens.Enabled = True
            MIVIRO.Lens.Focus()
        Else
            If iPickRTG = 1 Then
                MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(0, iPickSurf)
            End If

            If iPickRTG = 2 Then
                MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(2, iPickSurf)
            End If

            If iPickRTG = 3 Then
                MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(4, iPickSurf)
            End If

            MIVIRO.Lens.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Closing first re-enables the main window. The pickup is cleared for iPickSurf as it stood
    ''' when the form opened, because PickUpSet is not called on this path.
    ''' </summary>
    Private Sub Reset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Reset.Click
        Me.Close()
        MIVIRO.Lens.Enabled = True
        Dim ThisSurf As Short = iPickSurf
        If iPickRTG = 1 Then
            ' A zero coefficient and reference mark the property as having no pickup. The value
            ' already in the grid is kept and only the "P" marker is blanked.
            PickCoef(ThisSurf, 1) = 0
            PickRefSurf(ThisSurf, 1) = 0
            MIVIRO.Lens.Item(1, ThisSurf).Value = " "
            MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(0, ThisSurf)
        ElseIf iPickRTG = 2 Then
            PickCoef(ThisSurf, 2) = 0
            PickRefSurf(ThisSurf, 2) = 0
            MIVIRO.Lens.Item(3, ThisSurf).Value = " "
            MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(2, ThisSurf)
        ElseIf iPickRTG = 3 Then
            PickCoef(ThisSurf, 3) = 0
            PickRefSurf(ThisSurf, 3) = 0
            Dim Wcol As Short
            ' For glass, the per-wavelength index cells are made editable again.
            For Wcol = 1 To Nwave
                MIVIRO.Lens.Item(5 + Wcol, ThisSurf).ReadOnly = False
            Next
            MIVIRO.Lens.Item(5, ThisSurf).Value = " "
            MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(4, ThisSurf)
        End If
        MIVIRO.Lens.Focus()
    End Sub


    ''' <summary>
    ''' Right moves to Remove and Up returns to the surface box.
    ''' </summary>
    Private Sub SetteiButton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SetteiButton.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Right Then
            Reset.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            iSurfBox.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Remove sits between Setup and Cancel: Left goes to Setup, Right goes to Cancel and Up goes
    ''' to the surface box.
    ''' </summary>
    Private Sub Reset_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Reset.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Left Then
            SetteiButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            iSurfBox.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            CancelButton_Renamed.Focus()
        End If
    End Sub
End Class
