' Prepares and shows two evaluation dialogs from module-level state on this form. RayEval1Open
' sets up the shared RayEval1 dialog for one of several evaluation modes chosen by RayInterFace.
' It picks label texts by Language and by whether the field is given as an angle or as a height.
' It then loads the field values, places the dialog, disables this form and shows it. RayTraceOpen
' does the same kind of setup for RayTraceDialog. Both reset Nstop, RayRefDelta and RayRefEps
' before showing, so those values come from the open call rather than from whatever ran before.
Imports System.IO.Path
Imports System.Globalization.CultureInfo
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports CheckDrive
Imports System.Runtime.InteropServices

Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナ生成のコード "
#End Region

    ''' <summary>
    ''' Builds RayEval1 for the mode in RayInterFace: 2 plots rays on the image surface, 3 shows a
    ''' wavefront map, 4 is geometric MTF, 5 and 51 are PSF, 6 and 61 are wave-optical MTF, and 7 is
    ''' multi-field MTF. It fills the inputs from the RayObj*V values and then opens the dialog
    ''' without blocking.
    ''' </summary>
    Private Sub RayEval1Open()
        'Beam Trace
        Nstop = 1

        ' Fixed defaults are set on every open, so values left by an earlier run do not carry into
        ' this dialog.
        RayRefDelta = 0.01
        RayRefEps = 0.00001
        ' The four extra field labels and boxes start hidden for every mode. Only mode 7 turns
        ' them back on further down. ObjYLabel and RayObjY stay visible in all modes.
        RayEval1.ObjXLabel.Visible = False
        RayEval1.ObjZLabel.Visible = False
        RayEval1.Obj4Label.Visible = False
        RayEval1.Obj5Label.Visible = False

        RayEval1.RayObjX.Visible = False
        RayEval1.RayObjZ.Visible = False
        RayEval1.RayObjY4.Visible = False
        RayEval1.RayObjY5.Visible = False

        Dim strText As String
        ' The field counts as angle-based only when both hold: RayAiming is 1 and the magnitude of
        ' Th(0) is at least 1e8. For example, Th(0) = -1e10 with RayAiming = 1 gives the
        ' semi-field-angle wording. Th(0) = 500, or RayAiming = 0, gives the object-height
        ' wording.
        If RayAiming = 1 And Abs(Th(0)) >= 100000000 Then
            If Language = "ENG" Then
                strText = "'Fractional Field ' is fraction relative to the 'Semi Field Angle' "
                strText = strText & "defined in the 'Paraxial Setup '"
            Else
                strText = "Y視野角は、近軸条件の視野定義で指定された半画角"
                strText = strText & "の値を基準とした比率で指定します。"
            End If
        Else
            If Language = "ENG" Then
                strText = "'Fractional Field' is fraction relative to the 'Object Height' "
                strText = strText & "defined in the 'Paraxial Setup '"
            Else
                strText = "Y物体高は、近軸条件の視野定義で指定された物体高"
                strText = strText & "の値を基準とした比率で指定します。"
            End If
        End If
        ' This default help text stays only for modes not handled below. Each listed mode
        ' overwrites Label1.
        RayEval1.Label1.Text = strText

        ' The Japanese text is built first and then replaced in English mode. The Language test
        ' therefore only needs to cover the English case.
        If RayInterFace = 2 Then
            strText = "入射開口のグリッドに分布入射した光線のうち全系を通過した光線の像面上の入射点を" &
            "プロットします。"
            strText = strText & "軸上物点に対する回折限界（エアリーディスク半径）も出力します。"
            If Language = "ENG" Then
                strText = "This function plots the incident rays which arrived on the image surface." &
              "Airy Disc for axial field is plotted optionally."
            End If
            RayEval1.Label1.Text = strText

            ' Both English branches set the same label. Only the Japanese wording switches between
            ' angle ratio and height ratio.
            If RayAiming = 1 And Abs(Th(0)) >= 100000000 Then
                If Language = "ENG" Then
                    RayEval1.ObjYLabel.Text = "Fractional Field Y"
                Else
                    RayEval1.ObjYLabel.Text = "Y視野角比(視野定義の比率)"
                End If

            Else
                If Language = "ENG" Then
                    RayEval1.ObjYLabel.Text = "Fractional Field Y"
                Else
                    RayEval1.ObjYLabel.Text = "Y物体高比(視野定義の比率)"
                End If

            End If
            If Language = "ENG" Then
                RayEval1.LabelP1.Text = "Focus Shift"
            Else
                RayEval1.LabelP1.Text = "デフォーカス量"
            End If
        ElseIf RayInterFace = 3 Then
            If Language = "ENG" Then
                strText = "Wavefront map relative to reference sphere centered on chief ray point at image are plotted."
            Else
                strText = "主光線の像点を中心とする参照球面に基づく波面収差マップを算出表示します。"
            End If
            RayEval1.Label1.Text = strText

            If RayAiming = 1 And Abs(Th(0)) >= 100000000 Then
                If Language = "ENG" Then
                    RayEval1.ObjYLabel.Text = "Fractional Field Y"
                Else
                    RayEval1.ObjYLabel.Text = "Y視野角比(視野定義の比率)"
                End If

            Else
                If Language = "ENG" Then
                    RayEval1.ObjYLabel.Text = "Fractional Field Y"
                Else
                    RayEval1.ObjYLabel.Text = "Y物体高比(視野定義の比率)"
                End If

            End If
            If Language = "ENG" Then
                RayEval1.LabelP1.Text = "Focus Shift"
            Else
                RayEval1.LabelP1.Text = "デフォーカス量"
            End If

        ElseIf RayInterFace = 4 Then
            ' In this mode the help text and labels are set in Japanese whatever Language is.
            strText = "この幾何光学的MTFは収差が回折限界に近い系に対しては有意な結果をもたらしません。"
            strText = strText & "回折限界に近い系に対しては、［波動光学的像評価］の［波動光学的MTF］メニューを利用できます。"
            RayEval1.Label1.Text = strText
            If RayAiming = 1 And Abs(Th(0)) >= 100000000 Then
                RayEval1.ObjYLabel.Text = "Y視野角比(視野定義の比率)"
            Else
                RayEval1.ObjYLabel.Text = "Y物体高比(視野定義の比率)"
            End If
            RayEval1.LabelP1.Text = "デフォーカス量"
        ElseIf RayInterFace = 5 Or RayInterFace = 51 Then
            If Language = "ENG" Then
                strText = "Point Spread Function(PSF) is calculated based on OPD. " &
              "The center is the intersection point of chief ray with the image surface."
            Else
                strText = "波面収差に基づいて得られる点像強度分布を、主光線の像点を中心としてグラフィック" &
              "表示します。"

            End If

            RayEval1.Label1.Text = strText
            If RayAiming = 1 And Abs(Th(0)) >= 100000000 Then
                If Language = "ENG" Then
                    RayEval1.ObjYLabel.Text = "Fractional Field Y"
                Else
                    RayEval1.ObjYLabel.Text = "Y視野角比(視野定義の比率)"
                End If

            Else
                If Language = "ENG" Then
                    RayEval1.ObjYLabel.Text = "Fractional Field Y"
                Else
                    RayEval1.ObjYLabel.Text = "Y物体高比(視野定義の比率)"
                End If

            End If
            If Language = "ENG" Then
                RayEval1.LabelP1.Text = "Focus Shift"
                RayEval1.LabelA1.Text = "Patch Size"

            Else
                RayEval1.LabelP1.Text = "デフォーカス量"
                RayEval1.LabelA1.Text = "パッチサイズ"

            End If

        ElseIf RayInterFace = 6 Then
            ' Mode 6 and mode 61 below set the same labels. Their help texts differ only in the
            ' opening word.
            strText = "波動光学的MTFは、光線収差が小さく、回折限界に近い系に対して有意に適用されます。"
            strText = strText & "下記の『上限P-V OPD』の値（波長単位）は、この計算の実行を制御する一つの目安です。"
            RayEval1.Label1.Text = strText
            If RayAiming = 1 And Abs(Th(0)) >= 100000000 Then
                RayEval1.ObjYLabel.Text = "Y視野角比(視野定義の比率)"
            Else
                RayEval1.ObjYLabel.Text = "Y物体高比(視野定義の比率)"
            End If
            If Language = "ENG" Then
                RayEval1.LabelP1.Text = "Focus Shift"
            Else
                RayEval1.LabelP1.Text = "デフォーカス量"
            End If

        ElseIf RayInterFace = 61 Then


            strText = "この波動光学的MTFは、光線収差が小さく、回折限界に近い系に対して有意に適用されます。"
            strText = strText & "下記の『上限P-V OPD』の値（波長単位）は、この計算の実行を制御する一つの目安です。"
            RayEval1.Label1.Text = strText

            If RayAiming = 1 And Abs(Th(0)) >= 100000000 Then
                RayEval1.ObjYLabel.Text = "Y視野角比(視野定義の比率)"
            Else
                RayEval1.ObjYLabel.Text = "Y物体高比(視野定義の比率)"
            End If
            RayEval1.LabelP1.Text = "デフォーカス量"

        ElseIf RayInterFace = 7 Then
            ' Only this mode retitles the dialog. It also uses all five field inputs, numbered Y1
            ' to Y5, instead of the single one.
            RayEval1.Text = "MTF"
            If Language = "ENG" Then
                strText = "Modulation Transfer Function (MTF) through frequency(Linepairs/mm) " &
                "is calculated for multiple object fields."
            Else
                strText = "複数物点に対する MTF vs 周波数(Line Pairs/mm) を計算出力します。"
            End If
            RayEval1.Label1.Text = strText

            If RayAiming = 1 And Abs(Th(0)) >= 100000000 Then
                If Language = "ENG" Then
                    RayEval1.ObjYLabel.Text = "Frac Field Y1"
                    RayEval1.ObjXLabel.Text = "Frac Field Y2"
                    RayEval1.ObjZLabel.Text = "Frac Field Y3"
                    RayEval1.Obj4Label.Text = "Frac Field Y4"
                    RayEval1.Obj5Label.Text = "Frac Field Y5"
                Else
                    RayEval1.ObjYLabel.Text = "Y視野角比1"
                    RayEval1.ObjXLabel.Text = "Y視野角比2"
                    RayEval1.ObjZLabel.Text = "Y視野角比3"
                    RayEval1.Obj4Label.Text = "Y視野角比4"
                    RayEval1.Obj5Label.Text = "Y視野角比5"
                End If

            Else
                If Language = "ENG" Then
                    RayEval1.ObjYLabel.Text = "Frac Field Y1"
                    RayEval1.ObjXLabel.Text = "Frac Field Y2"
                    RayEval1.ObjZLabel.Text = "Frac Field Y3"
                    RayEval1.Obj4Label.Text = "Frac Field Y4"
                    RayEval1.Obj5Label.Text = "Frac Field Y5"
                Else
                    RayEval1.ObjYLabel.Text = "Y物体高比1"
                    RayEval1.ObjXLabel.Text = "Y物体高比2"
                    RayEval1.ObjZLabel.Text = "Y物体高比3"
                    RayEval1.Obj4Label.Text = "Y物体高比4"
                    RayEval1.Obj5Label.Text = "Y物体高比5"

                End If
            End If
            If Language = "ENG" Then
                RayEval1.LabelP1.Text = "Focus Shift"
            Else
                RayEval1.LabelP1.Text = "デフォーカス量"
            End If
            ' This undoes the hiding done at the top, so all five field labels and boxes show only
            ' in mode 7.
            RayEval1.ObjYLabel.Visible = True
            RayEval1.ObjXLabel.Visible = True
            RayEval1.ObjZLabel.Visible = True
            RayEval1.Obj4Label.Visible = True
            RayEval1.Obj5Label.Visible = True
            RayEval1.RayObjY.Visible = True
            RayEval1.RayObjX.Visible = True
            RayEval1.RayObjZ.Visible = True
            RayEval1.RayObjY4.Visible = True
            RayEval1.RayObjY5.Visible = True
        End If
        ' Mode 7 loads the five stored fields from MTFObj, using indices 1 to 5. Every other mode
        ' zeroes the four extra values but keeps RayObjYV from earlier use.
        If RayInterFace = 7 Then
            RayObjYV = MTFObj(1)
            RayObjXV = MTFObj(2)
            RayObjZV = MTFObj(3)
            RayObj4V = MTFObj(4)
            RayObj5V = MTFObj(5)
        Else
            RayObjXV = 0.0#
            RayObjZV = 0.0#
            RayObj4V = 0.0#
            RayObj5V = 0.0#
        End If

        ' Each value is formatted twice: first to six decimals, then padded to 16 characters by
        ' the @ placeholders. For example, 0.7 becomes "0.700000", which is then right-aligned
        ' with eight leading spaces.
        RayEval1.RayObjY.Text = VB6.Format(VB6.Format(RayObjYV, "0.000000"), "@@@@@@@@@@@@@@@@")
        RayEval1.RayObjX.Text = VB6.Format(VB6.Format(RayObjXV, "0.000000"), "@@@@@@@@@@@@@@@@")
        RayEval1.RayObjZ.Text = VB6.Format(VB6.Format(RayObjZV, "0.000000"), "@@@@@@@@@@@@@@@@")
        RayEval1.RayObjY4.Text = VB6.Format(VB6.Format(RayObj4V, "0.000000"), "@@@@@@@@@@@@@@@@")
        RayEval1.RayObjY5.Text = VB6.Format(VB6.Format(RayObj5V, "0.000000"), "@@@@@@@@@@@@@@@@")
        ' The wave number is formatted as digits only, then padded to five characters.
        RayEval1.SPDwaveNbrBox.Text = VB6.Format(VB6.Format(SPDwaveNbr, "####"), "@@@@@")
        ' Manual start position is needed for Top and Left to take effect. The dialog opens 30
        ' units below and to the right of this form's corner, with a fixed height of 600.
        RayEval1.StartPosition = FormStartPosition.Manual
        RayEval1.Top = Me.Top + 30
        RayEval1.Left = Me.Left + 30
        RayEval1.Height = 600
        ' Focus goes to the first field box. After SelectAll, moving SelectionStart to TextLength
        ' leaves the caret after the padded value.
        RayEval1.RayObjY.Focus()
        RayEval1.RayObjY.SelectAll()
        RayEval1.RayObjY.SelectionStart = RayEval1.RayObjY.TextLength
        ' Show does not block, so this form is disabled to stop input while the dialog is open.
        ' LensDrawG is disabled only when LensDrawnFlag is 1.
        Me.Enabled = False
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = False
        End If
        RayEval1.Show()
    End Sub

    ''' <summary>
    ''' Fills RayTraceDialog with the current field, aperture, reference surface and wave values,
    ''' then shows it. Most controls are reached by name through Controls. Each name must match a
    ''' control held directly in that collection, or the lookup yields Nothing and the property
    ''' access fails.
    ''' </summary>
    Private Sub RayTraceOpen()
        'Beam Trace
        Nstop = 1

        RayRefDelta = 0.01
        RayRefEps = 0.00001
        ' Label3 is hidden and Label6 is shown on every open, whatever the mode or language.
        RayTraceDialog.Controls("Label3").Visible = False
        RayTraceDialog.Controls("Label6").Visible = True

        Dim strText As String
        ' This uses the same angle-or-height test as RayEval1Open. Here the help text and the
        ' ObjYLabel caption are chosen by two separate checks.
        If RayAiming = 1 And Abs(Th(0)) >= 100000000 Then
            If Language = "ENG" Then
                strText = "'Fractional Field ' is fraction relative to the 'Semi Field Angle' "
                strText = strText & "specified in the 'Setup Paraxial Setup'"

            Else
                strText = "Y視野角比は、近軸条件の視野定義で指定された半画角"
                strText = strText & "の値を基準とした比率で指定します。"
            End If

        Else
            If Language = "ENG" Then
                strText = "'Fractional Field' is fraction relative to the 'Object Height' "
                strText = strText & "specified in the 'Setup Paraxial Setup'"
            Else
                strText = "Y物体高比は、近軸条件の視野定義で指定された物体高"
                strText = strText & "の値を基準とした比率で指定します。"
            End If
        End If

        RayTraceDialog.Controls("Label1").Text = strText
        If RayAiming = 1 And Abs(Th(0)) >= 100000000 Then
            If Language = "ENG" Then
                RayTraceDialog.ObjYLabel.Text = "Fractional Field Y"
            Else
                RayTraceDialog.Controls("ObjYLabel").Text = "Y視野角比"
            End If

        Else
            If Language = "ENG" Then
                RayTraceDialog.ObjYLabel.Text = "Fractional Field Y"
            Else
                RayTraceDialog.Controls("ObjYLabel").Text = "Y物体高比"
            End If

        End If
        ' The English text explains the pupil-fraction coordinates and which aperture they refer
        ' to. The Japanese text only says that coordinates are given as aperture ratios.
        If Language = "ENG" Then
            strText = "'Fractional Coordinate' is fraction relative to the 'Apertur Radius' of the system."
            strText = strText & " 'Apertur Radius' is the Entrance Pupil Radius for Standard Ray Aiming or "
            strText = strText & "STOP Radius for Wide Angle Ray Aiming'"
        Else
            strText = "入射光線の入射座標は、入射光の開口比率座標"
            strText = strText & "で指定します。"
        End If
        RayTraceDialog.Controls("Label2").Text = strText
        ' These boxes use five decimals rather than the six used in RayEval1. For example,
        ' RayObjYV = 1 shows as "1.00000", padded to 16 characters. RefSurfNbrV is formatted as a
        ' whole number padded to five.
        RayTraceDialog.Controls("RayObjY").Text = VB6.Format(VB6.Format(RayObjYV, "0.00000"), "@@@@@@@@@@@@@@@@")
        RayTraceDialog.Controls("RayObjX").Text = VB6.Format(VB6.Format(RayObjXV, "0.00000"), "@@@@@@@@@@@@@@@@")
        RayTraceDialog.Controls("RayObjZ").Text = VB6.Format(VB6.Format(RayObjZV, "0.00000"), "@@@@@@@@@@@@@@@@")
        RayTraceDialog.Controls("RefSurfNbr").Text = VB6.Format(VB6.Format(RefSurfNbrV, "0"), "@@@@@")
        RayTraceDialog.Controls("RayRefY").Text = VB6.Format(VB6.Format(RayRefYV, "0.00000"), "@@@@@@@@@@@@@@@@")
        RayTraceDialog.Controls("RayRefX").Text = VB6.Format(VB6.Format(RayRefXV, "0.00000"), "@@@@@@@@@@@@@@@@")
        RayTraceDialog.Controls("WaveNbr").Text = VB6.Format(VB6.Format(WaveNbrV, "####"), "@@@@@")
        ' Unlike RayEval1Open, this leaves the main form enabled and does not set the dialog's
        ' position before showing it.
        RayTraceDialog.Show()

    End Sub

End Class
