' Lets the user set the x and y axis limits for a plot, with default values shown beside editable
' boxes. Load disables AspFit, Mout and AspG, titles the labels, fills XminDefault, XmaxDefault,
' YminDefault and YmaxDefault from as_xdminS and its siblings, and fills the four user boxes from
' as_xdmin and its siblings; FormClosed enables those three windows again. Each user box follows
' the same cycle: Enter saves its text in Tag, KeyPress passes typed characters to InpFloat and on
' the Enter key parses and reformats the text into AspXminUv or the matching shared limit, Escape
' puts the Tag text back, and Leave reformats only when TempText is not empty. OK re-reads all
' four boxes and accepts them only if each minimum is below its maximum, then sets ZahyoFlag and
' shows AspG again, while Cancel just closes. Arrow keys move focus along a fixed chain of boxes
' and buttons.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' Every value it reads or writes (AspXminUv and its siblings, TempText, ZahyoFlag, the as_ limits,
''' AspSplineMode, AspFuncVar) is declared outside this class, so the form keeps no state of its own
''' beyond each box's Tag.
''' </summary>
Friend Class AxisSet
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Closes without any min/max check; limits already written into AspXminUv and the others by
	''' pressing Enter in a box stay as they are, and FormClosed still re-enables the disabled
	''' windows.
	''' </summary>
	Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click

		Me.Close()
		
	End Sub
	
	''' <summary>
	''' Up goes to YmaxUser and Left to OKbutton; other keys keep their default handling.
	''' </summary>
	Private Sub CancelButton_Renamed_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CancelButton_Renamed.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up
                Call YmaxUser.Focus()
            Case System.Windows.Forms.Keys.Left
                Call OKbutton.Focus()
        End Select

    End Sub
	
	Private Sub AxisSet_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

	End Sub
	
	''' <summary>
	''' Gives back the AspFit, Mout and AspG windows that AxisSet_Load disabled while this dialog is open.
	''' </summary>
	Private Sub AxisSet_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        AspFit.Enabled = True
        Mout.Enabled = True
        AspG.Enabled = True
	End Sub
	
	''' <summary>
	''' Reads the four boxes again with Val instead of using the shared values, so what is committed
	''' is the text as displayed, already rounded to six decimals by the formatting. Val skips the
	''' leading spaces added by the padding and returns 0 for text it cannot parse.
	''' </summary>
	Private Sub OKbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKbutton.Click

		Dim Temp1, Temp2 As Object
		Dim Temp3 As Object
		Dim Temp4 As Double
		Temp1 = Val(XminUser.Text)
		Temp2 = Val(XmaxUser.Text)
		Temp3 = Val(YminUser.Text)
		Temp4 = Val(YmaxUser.Text)
		
		' Both pairs must be strictly increasing, so equal limits fail too: Xmin 0, Xmax 10, Ymin
		' 5, Ymax 5 is rejected because 5 < 5 is false, and nothing is stored.
		If (Temp1 < Temp2) And (Temp3 < Temp4) Then
			AspXminUv = Temp1
			AspXmaxUv = Temp2
			AspYminUv = Temp3
			AspYmaxUv = Temp4
		Else 
			' The message says the minimum must be smaller than the maximum; focus returns to
			' XminUser and the dialog stays open with the boxes unchanged.
			Call MsgBox("最小値は最大値より小さいことが必要です", MsgBoxStyle.OkOnly, AppName)
            Call XminUser.Focus()
            Exit Sub
        End If
        ' ZahyoFlag is set to 1 only on this accepted path; Cancel and the rejected case leave it
        ' untouched.
        ZahyoFlag = &H1S
        Me.Close()
        ' AspG is closed and shown again only after all four limits have been stored.
        AspG.Close()
        AspG.Show()

	End Sub

	''' <summary>
	''' Up goes to YmaxUser and Right to CancelButton_Renamed, mirroring the Cancel button's Up and
	''' Left moves.
	''' </summary>
	Private Sub OKbutton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OKbutton.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up
                Call YmaxUser.Focus()
            Case System.Windows.Forms.Keys.Right
                Call CancelButton_Renamed.Focus()
        End Select
	End Sub
	
	Private Sub XmaxUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XmaxUser.Click

		XmaxUser.SelectionStart = XmaxUser.TextLength
		XmaxUser.SelectAll()

	End Sub
	
	''' <summary>
	''' Tag keeps the text as it was on entry; XmaxUser_KeyUp copies it back on Escape, undoing
	''' every edit made since focus arrived.
	''' </summary>
	Private Sub XmaxUser_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XmaxUser.Enter

		XmaxUser.Tag = (XmaxUser.Text)
		'X最大カーソル表示
		XmaxUser.SelectionStart = XmaxUser.TextLength
		XmaxUser.SelectAll()

	End Sub
	
	''' <summary>
	''' Down goes to YminUser and Up to XminUser; every other key is marked handled here, and typed
	''' characters are dealt with in XmaxUser_KeyPress.
	''' </summary>
	Private Sub XmaxUser_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles XmaxUser.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
                Call YminUser.Focus()
            Case System.Windows.Forms.Keys.Up
                Call XminUser.Focus()
            Case Else
                eventArgs.Handled = True
        End Select

    End Sub
	
    ''' <summary>
    ''' Three cases decide each key. Backspace leaves KeyAscii unchanged, so the text box deletes as
    ''' usual; Enter parses and reformats the box; any other character goes to InpFloat with the
    ''' box, 16 and 1, and KeyAscii is zeroed so the text box itself does not insert it.
    ''' </summary>
    Private Sub XmaxUser_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles XmaxUser.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case Chr(KeyAscii)
            Case vbBack
            Case vbCr
                '       ENTER キーチェック（同時にカーソルキーの動きを処理）
                TempText = ""
                AspXmaxUv = Val(XmaxUser.Text)
                ' Zero is tested first because its absolute value is below 0.00001 and would
                ' otherwise take the exponent form "0.000000E+00"; text Val cannot read also lands
                ' here as "0.000000".
                If AspXmaxUv = 0 Then
                    XmaxUser.Text = VB6.Format(AspXmaxUv, "0.000000")
                Else
                    ' Values of about ten million or more, or below 0.00001, use exponent form:
                    ' 25000000 becomes "2.500000E+07", while -0.5 stays fixed as "-0.500000".
                    If Math.Abs(AspXmaxUv) >= 9.99999999999E+06 Or Math.Abs(AspXmaxUv) < 0.00001 Then
                        XmaxUser.Text = VB6.Format(AspXmaxUv, "0.000000E+00")
                    Else
                        XmaxUser.Text = VB6.Format(AspXmaxUv, "0.000000")
                    End If
                End If
                ' The sixteen @ placeholders right-align the text in a 16-character field by
                ' padding spaces on the left; "1234.500000" has 11 characters, so it gets 5
                ' leading spaces.
                XmaxUser.Text = VB6.Format(XmaxUser.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                '       数字キー（小数点付き）の処理

                Call InpFloat(XmaxUser, 16, (Chr(KeyAscii)), 1)
                KeyAscii = 0

        End Select
        ' A zero KeyAscii becomes Chr(0) with Handled set, so nothing is inserted by the text box
        ' and the whole text is selected again; Backspace passes through unchanged.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            'X最大カーソル表示のため追加
            XmaxUser.SelectionStart = XmaxUser.TextLength
            XmaxUser.SelectAll()
        End If
    End Sub
	
	Private Sub XmaxUser_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles XmaxUser.KeyUp

		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			' Restores the text saved by XmaxUser_Enter; AspXmaxUv is not reverted here, but
			' OKbutton_Click re-reads the text in any case.
			XmaxUser.Text = Me.XmaxUser.Tag
			XmaxUser.SelectionStart = XmaxUser.TextLength
			XmaxUser.SelectAll()
		End If
		
	End Sub
	
	Private Sub XmaxUser_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles XmaxUser.Leave
        ' Reformats only when TempText is not empty. The Enter path in KeyPress clears it, so a
        ' box already reformatted by Enter is left alone when focus moves away; when it runs, the
        ' parsed value also goes into AspXmaxUv.
        If TempText <> "" Then
            TempText = ""
            AspXmaxUv = Val(XmaxUser.Text)
            If AspXmaxUv = 0 Then
                XmaxUser.Text = VB6.Format(AspXmaxUv, "0.000000")
            Else
                If Math.Abs(AspXmaxUv) >= 9.99999999999E+06 Or Math.Abs(AspXmaxUv) < 0.00001 Then
                    XmaxUser.Text = VB6.Format(AspXmaxUv, "0.000000E+00")
                Else
                    XmaxUser.Text = VB6.Format(AspXmaxUv, "0.000000")
                End If
            End If
            XmaxUser.Text = VB6.Format(XmaxUser.Text, "@@@@@@@@@@@@@@@@")
        Else

        End If

    End Sub
	
	Private Sub XminUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XminUser.Click

		XminUser.SelectAll()
		XminUser.SelectionStart = XminUser.TextLength
		
	End Sub
	
	Private Sub XminUser_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XminUser.Enter

		XminUser.Tag = (XminUser.Text)
		XminUser.SelectAll()
		XminUser.SelectionStart = XminUser.TextLength
		
	End Sub
	
	''' <summary>
	''' XminUser heads the chain, so only Down moves focus, to XmaxUser; Up has no target and is
	''' marked handled along with all other keys.
	''' </summary>
	Private Sub XminUser_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles XminUser.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
                Call XmaxUser.Focus()
            Case Else
                eventArgs.Handled = True
        End Select
	End Sub
	
	''' <summary>
	''' Same three-way handling as XmaxUser_KeyPress, with AspXminUv receiving the parsed value on
	''' Enter.
	''' </summary>
	Private Sub XminUser_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles XminUser.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case Chr(KeyAscii)
            Case vbBack
                '       ENTER キーチェック（同時にカーソルキーの動きを処理）
            Case vbCr
                TempText = ""
                AspXminUv = Val(XminUser.Text)
                If AspXminUv = 0 Then
                    XminUser.Text = VB6.Format(AspXminUv, "0.000000")
                Else
                    If Math.Abs(AspXminUv) >= 9.99999999999E+06 Or Math.Abs(AspXminUv) < 0.00001 Then
                        XminUser.Text = VB6.Format(AspXminUv, "0.000000E+00")
                    Else
                        XminUser.Text = VB6.Format(AspXminUv, "0.000000")
                    End If
                End If
                XminUser.Text = VB6.Format(XminUser.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                '       数字キー（小数点付き）の処理
                Call InpFloat(XminUser, 16, (Chr(KeyAscii)), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            XminUser.SelectAll()
            XminUser.SelectionStart = XminUser.TextLength
        End If
    End Sub
	
	Private Sub XminUser_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles XminUser.KeyUp

		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			XminUser.Text = Me.XminUser.Tag
			XminUser.SelectionStart = XminUser.TextLength
			XminUser.SelectAll()
		End If
		
	End Sub
	
	''' <summary>
	''' Same TempText rule as XmaxUser_Leave, updating AspXminUv.
	''' </summary>
	Private Sub XminUser_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles XminUser.Leave
        If TempText <> "" Then
            TempText = ""
            AspXminUv = Val(XminUser.Text)
            If AspXminUv = 0 Then
                XminUser.Text = VB6.Format(AspXminUv, "0.000000")
            Else
                If Math.Abs(AspXminUv) >= 9.99999999999E+06 Or Math.Abs(AspXminUv) < 0.00001 Then
                    XminUser.Text = VB6.Format(AspXminUv, "0.000000E+00")
                Else
                    XminUser.Text = VB6.Format(AspXminUv, "0.000000")
                End If
            End If
            XminUser.Text = VB6.Format(XminUser.Text, "@@@@@@@@@@@@@@@@")
        Else

        End If

    End Sub
	
	Private Sub YmaxUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YmaxUser.Click

		YmaxUser.SelectionStart = YmaxUser.TextLength
		YmaxUser.SelectAll()
		
	End Sub
	
	Private Sub YmaxUser_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YmaxUser.Enter

		YmaxUser.Tag = (YmaxUser.Text)
		YmaxUser.SelectionStart = YmaxUser.TextLength
		YmaxUser.SelectAll()
		
	End Sub
	
	''' <summary>
	''' YmaxUser ends the chain of boxes: Down leaves for OKbutton and Up returns to YminUser.
	''' </summary>
	Private Sub YmaxUser_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles YmaxUser.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Down
                Call OKbutton.Focus()
            Case System.Windows.Forms.Keys.Up
                Call YminUser.Focus()
            Case Else
                eventArgs.Handled = True
        End Select
	End Sub
	
    ''' <summary>
    ''' Same handling as the other boxes with AspYmaxUv as the target; entering 0.00000314 and
    ''' pressing Enter shows "3.140000E-06".
    ''' </summary>
    Private Sub YmaxUser_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles YmaxUser.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case Chr(KeyAscii)
            Case vbBack
                '       ENTER キーチェック（同時にカーソルキーの動きを処理）
            Case vbCr
                TempText = ""
                AspYmaxUv = Val(YmaxUser.Text)
                If AspYmaxUv = 0 Then
                    YmaxUser.Text = VB6.Format(AspYmaxUv, "0.000000")
                Else
                    If Math.Abs(AspYmaxUv) >= 9.99999999999E+06 Or Math.Abs(AspYmaxUv) < 0.00001 Then
                        YmaxUser.Text = VB6.Format(AspYmaxUv, "0.000000E+00")
                    Else
                        YmaxUser.Text = VB6.Format(AspYmaxUv, "0.000000")
                    End If
                End If
                YmaxUser.Text = VB6.Format(YmaxUser.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                '       数字キー（小数点付き）の処理

                Call InpFloat(YmaxUser, 16, (Chr(KeyAscii)), 1)
                KeyAscii = 0

        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            'Ｙ最大カーソル表示のため追加
            YmaxUser.SelectionStart = YmaxUser.TextLength
            YmaxUser.SelectAll()
        End If
    End Sub
	
	Private Sub YmaxUser_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles YmaxUser.KeyUp

		If e.KeyCode = System.Windows.Forms.Keys.Escape Then
			YmaxUser.Text = Me.YmaxUser.Tag
			'Ｙ最大カーソル表示のため追加
			YmaxUser.SelectionStart = YmaxUser.TextLength
			YmaxUser.SelectAll()
		End If
		
	End Sub
	
	''' <summary>
	''' Same TempText rule as XmaxUser_Leave, updating AspYmaxUv.
	''' </summary>
	Private Sub YmaxUser_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles YmaxUser.Leave
        If TempText <> "" Then
            TempText = ""
            AspYmaxUv = Val(YmaxUser.Text)
            If AspYmaxUv = 0 Then
                YmaxUser.Text = VB6.Format(AspYmaxUv, "0.000000")
            Else
                If Math.Abs(AspYmaxUv) >= 9.99999999999E+06 Or Math.Abs(AspYmaxUv) < 0.00001 Then
                    YmaxUser.Text = VB6.Format(AspYmaxUv, "0.000000E+00")
                Else
                    YmaxUser.Text = VB6.Format(AspYmaxUv, "0.000000")
                End If
            End If
            YmaxUser.Text = VB6.Format(YmaxUser.Text, "@@@@@@@@@@@@@@@@")
        Else

        End If

    End Sub

    Private Sub YminUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YminUser.Click

        YminUser.SelectionStart = YminUser.TextLength
        YminUser.SelectAll()

    End Sub

    Private Sub YminUser_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YminUser.Enter

        YminUser.Tag = (YminUser.Text)
        'Y最大カーソル表示のため追加
        YminUser.SelectionStart = YminUser.TextLength
        YminUser.SelectAll()

    End Sub

    ''' <summary>
    ''' Down goes to YmaxUser and Up back to XmaxUser, giving the vertical order XminUser, XmaxUser,
    ''' YminUser, YmaxUser, OKbutton.
    ''' </summary>
    Private Sub YminUser_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles YminUser.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Select Case KeyCode
            Case System.Windows.Forms.Keys.Down
                Call YmaxUser.Focus()
            Case System.Windows.Forms.Keys.Up
                Call XmaxUser.Focus()
            Case Else
                eventArgs.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' On Enter, AspYminUv receives Val's result before any rounding for display; the box then
    ''' shows 1.23456789 as "1.234568", and that rounded text is what OKbutton_Click reads later.
    ''' </summary>
    Private Sub YminUser_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles YminUser.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case Chr(KeyAscii)
            Case vbBack
                '       ENTER キーチェック（同時にカーソルキーの動きを処理）
            Case vbCr
                '       ENTER キーチェック（同時にカーソルキーの動きを処理）
                TempText = ""
                AspYminUv = Val(YminUser.Text)
                If AspYminUv = 0 Then
                    YminUser.Text = VB6.Format(AspYminUv, "0.000000")
                Else
                    ' The small-value cutoff in this box is 0.00001, so 0.000005 takes the
                    ' exponent form as "5.000000E-06".
                    If Math.Abs(AspYminUv) >= 9.99999999999E+06 Or Math.Abs(AspYminUv) < 0.00001 Then
                        YminUser.Text = VB6.Format(AspYminUv, "0.000000E+00")
                    Else
                        YminUser.Text = VB6.Format(AspYminUv, "0.000000")
                    End If
                End If
                YminUser.Text = VB6.Format(YminUser.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                '       数字キー（小数点付き）の処理
                Call InpFloat(YminUser, 16, (Chr(KeyAscii)), 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            'Ｙ最大カーソル表示のため追加
            YminUser.SelectionStart = YminUser.TextLength
            YminUser.SelectAll()
        End If
    End Sub

    Private Sub YminUser_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles YminUser.KeyUp

        If e.KeyCode = System.Windows.Forms.Keys.Escape Then

            YminUser.Text = Me.YminUser.Tag
            'Ｙ最大カーソル表示のため追加
            YminUser.SelectionStart = YminUser.TextLength
            YminUser.SelectAll()

        End If

    End Sub

    ''' <summary>
    ''' Same rule as XmaxUser_Leave: runs only when TempText is not empty, then updates AspYminUv
    ''' and reformats.
    ''' </summary>
    Private Sub YminUser_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles YminUser.Leave
        If TempText <> "" Then
            TempText = ""
            AspYminUv = Val(YminUser.Text)
            ' Formats as the other boxes do, so 0.0000012 shows as "1.200000E-06".
            If AspYminUv = 0 Then
                YminUser.Text = VB6.Format(AspYminUv, "0.000000")
            Else
                If Math.Abs(AspYminUv) >= 9.99999999999E+06 Or Math.Abs(AspYminUv) < 0.00001 Then
                    YminUser.Text = VB6.Format(AspYminUv, "0.000000E+00")
                Else
                    YminUser.Text = VB6.Format(AspYminUv, "0.000000")
                End If
            End If
            YminUser.Text = VB6.Format(YminUser.Text, "@@@@@@@@@@@@@@@@")
        Else

        End If

    End Sub

    ''' <summary>
    ''' Disabling AspFit, Mout and AspG stops input to those windows while the limits are edited;
    ''' AxisSet_FormClosed enables them again however the dialog closes.
    ''' </summary>
    Private Sub AxisSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AspFit.Enabled = False
        Mout.Enabled = False
        AspG.Enabled = False

        Me.Controls("Label1").Text = "x軸の最小値"
        Me.Controls("Label2").Text = "x軸の最大値"
        Me.Controls("Label3").Text = "y軸の最小値"
        Me.Controls("Label4").Text = "y軸の最大値"

        ' When AspSplineMode is 0 and AspFuncVar is not empty, the labels are named after the
        ' FxVar text on AspFit instead; with FxVar "t" they read "t軸の最小値" and "F(t)軸の最大値".
        If (AspSplineMode = 0) And AspFuncVar <> "" Then
            Me.Controls("Label1").Text = AspFit.Controls("FxVar").Text & "軸の最小値"
            Me.Controls("Label2").Text = AspFit.Controls("FxVar").Text & "軸の最大値"
            Me.Controls("Label3").Text = "F(" & AspFit.Controls("FxVar").Text & ")軸の最小値"
            Me.Controls("Label4").Text = "F(" & AspFit.Controls("FxVar").Text & ")軸の最大値"
        End If

        Dim Textemp As Object
        ' Only the large-value test applies here, unlike KeyPress and Leave, so a small value such
        ' as 0.000005 shows in fixed form as "0.000005" until Enter is pressed in its box.
        If Math.Abs(as_xdminS) >= 9.99999999999E+06 Then
            Textemp = VB6.Format(as_xdminS, "####0.000000E+00")
        Else
            Textemp = VB6.Format(as_xdminS, "########0.000000")
        End If
        ' Each Default box gets its as_ value padded to 16 characters, matching the width used by
        ' the editable boxes.
        Me.Controls("XminDefault").Text = VB6.Format((Textemp), "@@@@@@@@@@@@@@@@")

        If Math.Abs(as_xdmaxS) >= 9.99999999999E+06 Then
            Textemp = VB6.Format(as_xdmaxS, "####0.000000E+00")
        Else
            Textemp = VB6.Format(as_xdmaxS, "########0.000000")
        End If
        Me.Controls("XmaxDefault").Text = VB6.Format((Textemp), "@@@@@@@@@@@@@@@@")

        If Math.Abs(as_ydminS) >= 9.99999999999E+06 Then
            Textemp = VB6.Format(as_ydminS, "####0.000000E+00")
        Else
            Textemp = VB6.Format(as_ydminS, "########0.000000")
        End If
        Me.Controls("YminDefault").Text = VB6.Format((Textemp), "@@@@@@@@@@@@@@@@")

        If Math.Abs(as_ydmaxS) >= 9.99999999999E+06 Then
            Textemp = VB6.Format(as_ydmaxS, "####0.000000E+00")
        Else
            Textemp = VB6.Format(as_ydmaxS, "########0.000000")
        End If
        Me.Controls("YmaxDefault").Text = VB6.Format((Textemp), "@@@@@@@@@@@@@@@@")

        If Math.Abs(as_xdmin) >= 9.99999999999E+06 Then
            Textemp = VB6.Format(as_xdmin, "####0.000000E+00")
        Else
            Textemp = VB6.Format(as_xdmin, "########0.000000")
        End If
        ' The editable boxes start from as_xdmin, as_xdmax, as_ydmin and as_ydmax; AspXminUv and
        ' its siblings are not written here, and in this form they change only through Enter,
        ' Leave with TempText set, or OK.
        Me.Controls("XminUser").Text = VB6.Format((Textemp), "@@@@@@@@@@@@@@@@")

        If Math.Abs(as_xdmax) >= 9.99999999999E+06 Then
            Textemp = VB6.Format(as_xdmax, "####0.000000E+00")
        Else
            Textemp = VB6.Format(as_xdmax, "########0.000000")
        End If
        Me.Controls("XmaxUser").Text = VB6.Format((Textemp), "@@@@@@@@@@@@@@@@")

        If Math.Abs(as_ydmin) >= 9.99999999999E+06 Then
            Textemp = VB6.Format(as_ydmin, "####0.000000E+00")
        Else
            Textemp = VB6.Format(as_ydmin, "########0.000000")
        End If
        Me.Controls("YminUser").Text = VB6.Format((Textemp), "@@@@@@@@@@@@@@@@")

        If Math.Abs(as_ydmax) >= 9.99999999999E+06 Then
            Textemp = VB6.Format(as_ydmax, "####0.000000E+00")
        Else
            Textemp = VB6.Format(as_ydmax, "########0.000000")
        End If
        Me.Controls("YmaxUser").Text = VB6.Format((Textemp), "@@@@@@@@@@@@@@@@")

        XminUser.Focus()

    End Sub
End Class
