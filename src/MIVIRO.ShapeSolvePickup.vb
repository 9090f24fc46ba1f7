' Menu handlers on the main lens form that start a curvature-radius solve, or a shape or thickness
' pickup, for the surface in the lens grid's current row. Each handler first checks whether the
' request would clash with an existing solve or pickup. For the solve, it also checks the aperture
' setting and the Rn data of the surface. On a clash it shows a bilingual message box and stops;
' otherwise it writes the chosen surface, item and sign into shared form fields, fills the caption
' and input box of the SolveOption or PickUpOption window, and shows that window modelessly. The
' PickCoef and iSolvCv checks keep a solve and a pickup on the same curvature mutually exclusive.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form
#Region "Windows のフォーム デザイナで生成されたコード "
#End Region
    ''' <summary>
    ''' Opens SolveOption for a curvature solve on the current row after four guards; each failing
    ''' guard shows a message and leaves iSolvSurf and iSolvType untouched.
    ''' </summary>
    Private Sub MnuCvSolve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCvSolve.Click
        Dim MsgBuff As String
        Dim I As Integer

        ' SysApertureSpec values 3 and 4 block this solve outright, before the selected row is
        ' even read.
        If SysApertureSpec = 3 Or SysApertureSpec = 4 Then
            If Language = "ENG" Then
                MsgBuff = "System Aperture has been defined at image side."
                MsgBuff = MsgBuff & vbCrLf & "CV solve using marginal axial ray angle may not be available."
            Else
                MsgBuff = "近軸条件の設定で開口が像側で指定されています。"
                MsgBuff = MsgBuff & vbCrLf & "曲率半径の近軸軸上線の射出角によるソルブ指定はできません。"
            End If
            MsgBox(MsgBuff, , AppName)
            Exit Sub
        End If

        ' The grid row index is used directly as the surface number for PickCoef, Rn and
        ' iSolvSurf.
        I = Lens.CurrentCell.RowIndex
        ' A nonzero coefficient in column 1 means the radius is already picked up, and the solve
        ' is refused so that pickup and solve never both drive one radius.
        If PickCoef(I, 1) <> 0 Then
            If Language = "ENG" Then
                MsgBuff = "This curvature radius has been defined by Pickup option."
                MsgBuff = MsgBuff & vbCrLf & "It must be removed to use Solve option instead."
            Else
                MsgBuff = "この面の曲率半径はピックアップ指定されています。"
                MsgBuff = MsgBuff & vbCrLf & "ソルブ指定のためにはピックアップを解除してください。"
                MsgBuff = MsgBuff & vbCrLf & "この面の曲率半径を直接入力してEnterキーで確定する"
                MsgBuff = MsgBuff & vbCrLf & "ことでもピックアップは解除されます。"
            End If
            MsgBox(MsgBuff, , AppName)
            Exit Sub
        End If

        If I < 1 Then Exit Sub
        ' Values closer than 1e-6 count as equal, e.g. 1.5 and 1.5000005 differ by 5e-7 and are
        ' refused. A negative product, e.g. 1.0 against -1.0, means a sign change between the two
        ' rows and is refused as a reflective surface.
        If Math.Abs(Rn(I, 1) - Rn(I - 1, 1)) < 0.000001 Then
            If Language = "ENG" Then
                MsgBox("Front and back refractive index data for this surface are same." & vbCrLf & "CV solve is not available", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("この面の前後の屈折率が同じです。Solve指定ができません", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, AppName)
            End If
            Exit Sub
        ElseIf Rn(I, 1) * Rn(I - 1, 1) < 0 Then
            If Language = "ENG" Then
                MsgBox("CV solve is not available for reflective surface.", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("反射面では曲率半径Solveの指定ができません", Microsoft.VisualBasic.MsgBoxStyle.OkOnly, AppName)
            End If
            Exit Sub
        End If

        ' Both fields are set before Show so the solve window opens with this surface and type 1
        ' already in place.
        iSolvSurf = I
        iSolvType = 1
        ' Screen height goes to twips and back, so Top lands at half the primary screen height,
        ' e.g. 540 px on a 1080 px screen; ScrWidth is passed through TwipsToPixelsX, so it is
        ' taken as twips.
        SolveOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 1 / 2)
        SolveOption.Left = VB6.TwipsToPixelsX(ScrWidth * 1 / 2)
        ' Show is modeless, so this handler returns at once and the chosen values stay in the
        ' shared fields.
        SolveOption.Show()

    End Sub

    ''' <summary>
    ''' Starts a positive shape pickup: refuses if the radius of the current row is solved,
    ''' otherwise sets item 1 and coefficient +1 and opens PickUpOption.
    ''' </summary>
    Private Sub PikShape_Click(sender As System.Object, e As System.EventArgs) Handles PikShape.Click
        iPickSurf = Lens.CurrentCell.RowIndex
        ' Any nonzero iSolvCv entry blocks the pickup, the counterpart of the PickCoef check in
        ' MnuCvSolve_Click.
        If iSolvCv(iPickSurf) <> 0 Then
            Dim msg As String
            If Language = "ENG" Then
                msg = "Cruvatur radius of this surface has been defined by 'Solve' option."
                msg = msg & vbCrLf & "Solve option must be removed to use Pickup option."
                msg = msg & vbCrLf & "Direct input of the curvature radius to the cell "
                msg = msg & vbCrLf & "removes 'Solve' option."
            Else
                msg = "この面の曲率半径はソルブ指定されています。"
                msg = msg & vbCrLf & "ピックアップ指定のためにはソルブを解除してください。"
                msg = msg & vbCrLf & "この面の曲率半径を直接入力してEnterキーで確定する"
                msg = msg & vbCrLf & "ことでもソルブは解除されます。"
            End If
            MsgBox(msg, , AppName)
            Exit Sub
        End If

        ' iPickRTG selects the column of PickRefSurf read below (1 for shape here, 2 in
        ' PikTh_Click), and tempPickCoef carries the sign of the pickup.
        iPickRTG = 1
        tempPickCoef = 1

        If Language = "ENG" Then
            PickUpOption.Text = "Positive Pickup of Surface Shape"
            PickUpOption.Controls("Label1").Text = "Pickup definition of Surf." & VB6.Format(iPickSurf)
            ' The inner Format turns the stored reference surface into text and the outer "@@@@@"
            ' right-aligns it in five characters, e.g. 7 becomes four spaces then 7.
            PickUpOption.Controls("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG)), "@@@@@")
        Else
            PickUpOption.Text = "面形状の正ピックアップ"
            PickUpOption.Controls("Label1").Text = "第" & VB6.Format(iPickSurf) & "面の正ピックアップ指定"
            PickUpOption.Controls("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG)), "@@@@@")
        End If

        PickUpOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 1 / 2)
        PickUpOption.Left = VB6.TwipsToPixelsX(ScrWidth * 1 / 2)
        PickUpOption.Show()


    End Sub

    ''' <summary>
    ''' Same flow as PikShape_Click but with tempPickCoef -1, negative-pickup captions, a window
    ''' placed at 40% of the screen size and focus moved to the surface box.
    ''' </summary>
    Private Sub PikShapeNegative_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PikShapeNegative.Click
        iPickSurf = Lens.CurrentCell.RowIndex
        If iSolvCv(iPickSurf) <> 0 Then
            Dim msg As String
            If Language = "ENG" Then
                msg = "Cruvatur radius of this surface has been defined by 'Solve' option."
                msg = msg & vbCrLf & "Solve option must be removed to use Pickup option."
                msg = msg & vbCrLf & "Direct input of the curvature radius to the cell "
                msg = msg & vbCrLf & "removes 'Solve' option."
            Else
                msg = "この面の曲率半径はソルブ指定されています。"
                msg = msg & vbCrLf & "ピックアップ指定のためにはソルブを解除してください。"
                msg = msg & vbCrLf & "この面の曲率半径を直接入力してEnterキーで確定する"
                msg = msg & vbCrLf & "ことでもソルブは解除されます。"
            End If
            MsgBox(msg, , AppName)
            Exit Sub
        End If

        iPickRTG = 1
        tempPickCoef = -1

        If Language = "ENG" Then
            PickUpOption.Text = "Negative Pickup of Surface Shape"
            PickUpOption.Controls("Label1").Text = "Pickup definition of Surf." & VB6.Format(iPickSurf)
            PickUpOption.Controls("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG)), "@@@@@")
        Else
            PickUpOption.Text = "面形状の負ピックアップ"
            PickUpOption.Controls("Label1").Text = "第" & VB6.Format(iPickSurf) & "面の負ピックアップ指定"
            PickUpOption.Controls("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG)), "@@@@@")
        End If


        ' Factor 0.4 instead of 1/2 puts the window up and left of the positive-pickup position,
        ' e.g. Top 432 px on a 1080 px screen.
        PickUpOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 0.4)
        PickUpOption.Left = VB6.TwipsToPixelsX(ScrWidth * 0.4)
        PickUpOption.Show()

        ' Focus is set after Show because a control can only take focus once its form is visible.
        PickUpOption.Controls("iSurfBox").Focus()

    End Sub

    ''' <summary>
    ''' No Handles clause ties this method to a control here; its body matches
    ''' PikShapeNegative_Click, sign -1, 40% placement and focus call included.
    ''' </summary>
    Private Sub PikShapeNegative0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        iPickSurf = Lens.CurrentCell.RowIndex
        If iSolvCv(iPickSurf) <> 0 Then
            Dim msg As String
            If Language = "ENG" Then
                msg = "Cruvatur radius of this surface has been defined by 'Solve' option."
                msg = msg & vbCrLf & "Solve option must be removed to use Pickup option."
                msg = msg & vbCrLf & "Direct input of the curvature radius to the cell "
                msg = msg & vbCrLf & "removes 'Solve' option."
            Else
                msg = "この面の曲率半径はソルブ指定されています。"
                msg = msg & vbCrLf & "ピックアップ指定のためにはソルブを解除してください。"
                msg = msg & vbCrLf & "この面の曲率半径を直接入力してEnterキーで確定する"
                msg = msg & vbCrLf & "ことでもソルブは解除されます。"
            End If
            MsgBox(msg, , AppName)
            Exit Sub
        End If

        iPickRTG = 1
        tempPickCoef = -1

        If Language = "ENG" Then
            PickUpOption.Text = "Negative Pickup of Surface Shape"
            PickUpOption.Controls("Label1").Text = "Pickup definition of Surf." & VB6.Format(iPickSurf)
            PickUpOption.Controls("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG)), "@@@@@")
        Else
            PickUpOption.Text = "面形状の負ピックアップ"
            PickUpOption.Controls("Label1").Text = "第" & VB6.Format(iPickSurf) & "面の負ピックアップ指定"
            PickUpOption.Controls("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG)), "@@@@@")
        End If


        PickUpOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 0.4)
        PickUpOption.Left = VB6.TwipsToPixelsX(ScrWidth * 0.4)
        PickUpOption.Show()
        PickUpOption.Controls("iSurfBox").Focus()


    End Sub

    ''' <summary>
    ''' No Handles clause ties this method to a control here; its body matches PikShape_Click, with
    ''' sign +1, shape item 1 and half-screen placement.
    ''' </summary>
    Private Sub PikShape0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        iPickSurf = Lens.CurrentCell.RowIndex
        If iSolvCv(iPickSurf) <> 0 Then
            Dim msg As String
            If Language = "ENG" Then
                msg = "Cruvatur radius of this surface has been defined by 'Solve' option."
                msg = msg & vbCrLf & "Solve option must be removed to use Pickup option."
                msg = msg & vbCrLf & "Direct input of the curvature radius to the cell "
                msg = msg & vbCrLf & "removes 'Solve' option."
            Else
                msg = "この面の曲率半径はソルブ指定されています。"
                msg = msg & vbCrLf & "ピックアップ指定のためにはソルブを解除してください。"
                msg = msg & vbCrLf & "この面の曲率半径を直接入力してEnterキーで確定する"
                msg = msg & vbCrLf & "ことでもソルブは解除されます。"
            End If
            MsgBox(msg, , AppName)
            Exit Sub
        End If

        iPickRTG = 1
        tempPickCoef = 1

        If Language = "ENG" Then
            PickUpOption.Text = "Positive Pickup of Surface Shape"
            PickUpOption.Controls("Label1").Text = "Pickup definition of Surf." & VB6.Format(iPickSurf)
            PickUpOption.Controls("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG)), "@@@@@")
        Else
            PickUpOption.Text = "面形状の正ピックアップ"
            PickUpOption.Controls("Label1").Text = "第" & VB6.Format(iPickSurf) & "面の正ピックアップ指定"
            PickUpOption.Controls("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG)), "@@@@@")
        End If

        PickUpOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 1 / 2)
        PickUpOption.Left = VB6.TwipsToPixelsX(ScrWidth * 1 / 2)
        PickUpOption.Show()


    End Sub


    ''' <summary>
    ''' Thickness pickup: the guard checks iSolvTh instead of iSolvCv, and iPickRTG 2 makes the
    ''' input box show column 2 of PickRefSurf for this surface.
    ''' </summary>
    Private Sub PikTh_Click(sender As System.Object, e As System.EventArgs) Handles PikTh.Click
        iPickSurf = Lens.CurrentCell.RowIndex

        If iSolvTh(iPickSurf) <> 0 Then
            Dim msg As String
            If Language = "ENG" Then
                msg = "Thickness of this surface has been defined by 'Solve' option."
                msg = msg & vbCrLf & "Solve option must be removed to use Pickup option."
                msg = msg & vbCrLf & "Direct input of the thickness to the cell "
                msg = msg & vbCrLf & "removes 'Solve' option."
            Else
                msg = "この面の面間隔はソルブ指定されています。"
                msg = msg & vbCrLf & "ピックアップ指定のためにはソルブを解除してください。"
                msg = msg & vbCrLf & "この面の面間隔を直接入力してEnterキーで確定する"
                msg = msg & vbCrLf & "ことでもソルブは解除されます。"
            End If
            MsgBox(msg, , AppName)
            Exit Sub
        End If

        ' Item and sign must be set before the caption and box are filled, since the box text
        ' reads PickRefSurf through iPickRTG.
        iPickRTG = 2
        tempPickCoef = 1


        If Language = "ENG" Then
            PickUpOption.Text = "Positive Pickup of thickness"
            PickUpOption.Controls("Label1").Text = "Pickup definition of Surf." & VB6.Format(iPickSurf)
            PickUpOption.Controls("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG)), "@@@@@")
        Else
            PickUpOption.Text = "面間隔の正ピックアップ"
            PickUpOption.Controls("Label1").Text = "第" & VB6.Format(iPickSurf) & "面の正ピックアップ指定"
            PickUpOption.Controls("iSurfBox").Text = VB6.Format(VB6.Format(PickRefSurf(iPickSurf, iPickRTG)), "@@@@@")
        End If


        ' Placement matches the positive shape pickup, at half the screen height and half of
        ' ScrWidth.
        PickUpOption.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height) * 1 / 2)
        PickUpOption.Left = VB6.TwipsToPixelsX(ScrWidth * 1 / 2)
        PickUpOption.Show()

    End Sub

End Class
