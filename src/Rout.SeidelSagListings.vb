' Builds three text reports for the lens analysis window: the Seidel third-order aberration page,
' a sag table for one surface, and a chief-ray and axial-fan listing. Input comes from the shared
' DEFINI and ComAnalysis values, and each report is built up in a Moji string that is drawn onto
' the DrawP picture box, copied to the clipboard, or both. SagValueOut and SagValueClip call each
' other: SagValueOut asks SagValueClip for text with flag 1, and SagValueClip with flag 0 copies
' the text, shows a notice and then calls SagValueOut to redraw. LongClip works the same way with
' LongOut, and every report switches its wording on whether Language is "ENG".
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class Rout
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------------
    '   NAME: Seidel 3rd Aberration calculation.
    '   NOTE: None.
    '   WARNING: None.
    '--------------------------------------------------------------------------------
    Private Sub Seidel3Out()
        ' Draws the lens header and the Seidel title onto DrawP, passes Moji to Seidel3Out0, and
        ' then draws whatever Moji holds afterwards as a tabbed table below the title.
        Dim Moji, keyword As String
        Dim gr As System.Drawing.Graphics
        Dim fnt As Font
        Dim brs As SolidBrush
        Dim strUnder As SizeF
        ' YY holds the vertical drawing position, and MAX is an estimate of the height the page
        ' needs.
        Dim YY, Texthigh, MAX As Double

        strUnder = New SizeF()

        ' Any runtime error jumps to ErrorHandler, which restores the cursor and disposes
        ' whichever drawing objects were created.
        On Error GoTo ErrorHandler

        'カーソルを砂時計にする
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' DrawP is moved to the origin and given a fixed 2000 by 3000 size before drawing, so each
        ' Seidel page starts from the same canvas size.
        DrawP.Top = 0
        DrawP.Left = 0
        DrawP.Width = 2000
        DrawP.Height = 3000
        ' All drawing below goes through the Graphics object returned by AutoRedraw for DrawP.
        gr = AutoRedraw(Me.DrawP)       '再描画有
        fnt = New System.Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        brs = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        gr.Clear(Color.White)
        'ボタンを不可視
        MnuPrint.Visible = False
        MnuGraph.Visible = False
        ' The header is wrapped in line breaks, so the measured height covers the whole multi-line
        ' block; every vertical step below is a multiple of that block height rather than of one
        ' text line.
        Moji = vbCrLf & DEFINI.LensHeadder & vbCrLf
        'レンズヘッダ出力
        strUnder = gr.MeasureString(Moji, fnt)
        Texthigh = strUnder.Height
        Dim strWidth As Double = strUnder.Width
        ' Example: with Texthigh = 50 and Msurf = 10, YY = 50 + 55 = 105 and MAX = 105 + 10 * 50 *
        ' 1.5 = 855, which leaves the height at 3000; with Msurf = 40, MAX = 3105 and DrawP grows
        ' to 3105.
        YY = Texthigh + Texthigh * 1.1
        MAX = YY + DEFINI.Msurf * Texthigh * 1.5
        If MAX >= DrawP.Height Then
            ' CShort limits the height to the Short range, so a MAX above 32767 overflows and
            ' sends control to ErrorHandler.
            DrawP.Height = CShort(MAX)
        End If

        ' Any Language value other than "ENG" gives the Japanese caption.
        If ComAnalysis.Language = "ENG" Then
            Me.Text = "Seidel 3rd Order Aberration"
        Else
            Me.Text = "三次収差係数"
        End If

        Moji = vbCrLf & DEFINI.LensHeadder & vbCrLf
        'レンズヘッダ出力
        gr.DrawString(Moji, fnt, Brushes.Black, 0, CShort(Texthigh * 1.1))
        ' YY is reset to the header position, so the YY computed above feeds only the MAX estimate
        ' and not the layout.
        YY = CShort(Texthigh * 1.1)

        If ComAnalysis.Language = "ENG" Then
            Moji = "   ***** Seidel 3rd Order Aberration *****" & vbCrLf
        Else
            Moji = "   ***** 三次収差係数 *****" & vbCrLf
        End If
        ' The title goes one step of 1.1 block heights below the header.
        YY = CShort(YY + Texthigh * 1.1)
        gr.DrawString(Moji, fnt, Brushes.Black, 0, YY)

        Call Seidel3Out0(Moji)

        'この部分の描画
        YY = YY + Texthigh * 1.1

        Dim gamenn As Rectangle
        ' The layout rectangle is 800 wide and 2 * Msurf block heights tall, and DrawString clips
        ' text that falls outside it.
        gamenn = New Rectangle(0, YY, 800, Texthigh * DEFINI.Msurf * 2)
        'タブのRectangle に描画
        Dim Sf As System.Drawing.StringFormat = New StringFormat
        Dim FrgBrush As SolidBrush
        FrgBrush = New SolidBrush(System.Drawing.Color.FromArgb(255, 0, 0, 255))
        ' With a zero offset the stops are spacings, so tab positions fall at 5, 15, 25, 35, 45
        ' and 55 drawing units.
        Dim tabs() As Single = New Single() {5, 10, 10, 10, 10, 10}
        Sf.SetTabStops(0, tabs)
        ' The table is drawn with the form's own Font and not with fnt, so it can differ in face
        ' and size from the header.
        gr.DrawString(Moji, Me.Font, Brushes.Black, gamenn, Sf)
        '終了部
        System.Windows.Forms.Cursor.Current = Cursors.Default
        '--------------------------------------------------------------------------------
        '   ERROR HANDLER
        '--------------------------------------------------------------------------------
ErrorHandler:
        ' These lines also run after a normal finish, because control falls through from the
        ' drawing code, so the font, brushes and string format are disposed on both paths.
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If Not fnt Is Nothing Then fnt.Dispose()
        If Not brs Is Nothing Then brs.Dispose()
        If Not FrgBrush Is Nothing Then FrgBrush.Dispose()
        If Not Sf Is Nothing Then Sf.Dispose()
    End Sub
    '--------------------------------------------------------------------------------
    '   NAME:  サグ値計算処理
    '   NOTE: None.
    '   WARNING: None.
    '--------------------------------------------------------------------------------
    Private Sub SagValueClip(ByRef Moji As String, ByRef WindowOutFlag As Integer)
        ' Builds a sag table for surface SagSurfV at the fixed X SagXV, with NsagStep + 1 rows
        ' running from Y = SagYV down to Y = 0, each giving the sag Z and a slope. With
        ' WindowOutFlag 0 it also copies the text, shows a notice and redraws the window.
        Dim i As Short
        Dim keyword As String
        Dim ErCode As Short
        Dim X, Y, Z, G As Double
        Dim Y1, ZZ, TanG As Double
        Dim Word As String
        Dim gr As System.Drawing.Graphics
        Dim fnt As Font
        Dim brs As SolidBrush
        Dim strUnder As SizeF
        Dim Yd, Texthigh As Double

        strUnder = New SizeF()
        Word = ""

        ' On error only the cursor is restored; Moji keeps whatever text had been built up to that
        ' point.
        On Error GoTo ErrorHandler

        'カーソルを砂時計にする
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        'レンズヘッダ出力
        Moji = DEFINI.LensHeadder & vbCrLf & vbCrLf

        ' Each header line spells out the columns that every loop row appends: step, Y, X, sag and
        ' slope.
        If ComAnalysis.Language = "ENG" Then
            keyword = "  ***** Surface " & ComAnalysis.SagSurfV & " Sag values *****"
            Moji = Moji & keyword & vbCrLf & vbCrLf
            Moji = Moji & " Step"
            Moji = Moji & "           Y    "
            Moji = Moji & "           X    "
            Moji = Moji & "    Sag(Z-Coord)"
            Moji = Moji & "      Slope(Tan)"
            Moji = Moji & vbCrLf
        Else
            keyword = "  ***** 第" & ComAnalysis.SagSurfV & "面 サグ量計算 *****"
            Moji = Moji & keyword & vbCrLf & vbCrLf
            Moji = Moji & "ｽﾃｯﾌﾟ"
            Moji = Moji & "           Y座標"
            Moji = Moji & "           X座標"
            Moji = Moji & "   サグ値(Z座標)"
            Moji = Moji & "     傾き(Tan値)"
            Moji = Moji & vbCrLf
        End If

        Dim Xx As String
        ' Example: SagYV = 10 and NsagStep = 5 give Yd = 2, so the rows sample Y = 10, 8, 6, 4, 2
        ' and 0.
        Yd = ComAnalysis.SagYV / ComAnalysis.NsagStep
        For i = 0 To ComAnalysis.NsagStep
            ' The step label counts down from NsagStep to 0 and is right-aligned in five
            ' characters by the "@@@@@" pattern.
            keyword = VB6.Format(ComAnalysis.NsagStep - i, "####0")
            keyword = VB6.Format(keyword, "@@@@@")
            Moji = Moji & keyword
            Y = ComAnalysis.SagYV - i * Yd
            ' Y1 is the next lower sample, and the slope below is taken between Y and Y1.
            Y1 = Y - Yd
            DEFINI.Conv166New(keyword, Y)
            Moji = Moji & keyword
            DEFINI.Conv166New(keyword, ComAnalysis.SagXV)
            Moji = Moji & keyword
            ' SAGZ writes the sag into SagZV and sets ErCode; a non-zero code ends the row with a
            ' message and skips its sag and slope.
            ComAnalysis.SAGZ(ComAnalysis.SagSurfV, Y, ComAnalysis.SagXV, ComAnalysis.SagZV, ErCode)
            If ErCode <> 0 Then
                If ComAnalysis.Language = "ENG" Then
                    Moji = Moji & "  Sag not computed." & vbCrLf
                Else
                    Moji = Moji & "  サグ値を計算できません" & vbCrLf
                End If
                Continue For
            End If
            DEFINI.Conv166New(keyword, ComAnalysis.SagZV)
            Moji = Moji & keyword
            ' The last row (Y = 0) gets slope 0; other rows use the backward difference (Z(Y) -
            ' Z(Y - Yd)) / Yd. Example: Z(10) = 2.5, Z(8) = 1.6 and Yd = 2 give TanG = 0.45.
            If i = ComAnalysis.NsagStep Then
                TanG = 0
            Else
                ComAnalysis.SAGZ(ComAnalysis.SagSurfV, Y1, ComAnalysis.SagXV, ZZ, ErCode)
                TanG = (ComAnalysis.SagZV - ZZ) / Yd
            End If
            ' ErCode here comes from the second SAGZ call, or from the first on the last row; a
            ' non-zero value ends the row without a slope.
            If ErCode <> 0 Then
                Moji = Moji & vbCrLf
                Continue For
            End If
            DEFINI.Conv166New(keyword, TanG)
            Moji = Moji & keyword & vbCrLf
        Next i

        ' Flag 0 copies the text, shows the copy notice and then redraws the window. Any other
        ' flag only builds the text.
        If WindowOutFlag = 0 Then

            'クリップボードにコピー
            My.Computer.Clipboard.Clear()
            ' The clipboard is cleared first, so only the new table text remains on it.
            My.Computer.Clipboard.SetText(Moji)

            'カーソルを元に戻す
            System.Windows.Forms.Cursor.Current = Cursors.Default

            If ComAnalysis.Language = "ENG" Then
                Word = "Copied To clipboard." + vbCrLf
            Else
                Word = "クリップボードに表示内容をコピーしました。" + vbCrLf
            End If
            MsgBox(Word, MsgBoxStyle.OkOnly, DEFINI.AppName)

            ' SagValueOut calls back into this method with flag 1, so the redraw rebuilds the same
            ' text without copying it again or calling SagValueOut a second time.
            Call SagValueOut()

        End If

        'カーソルを元に戻す
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' Exit Sub keeps the normal path from running into ErrorHandler.
        Exit Sub
        '--------------------------------------------------------------------------------
        '   ERROR HANDLER
        '--------------------------------------------------------------------------------
ErrorHandler:
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    '--------------------------------------------------------------------------------
    '   NAME:サグデータ出力
    '   NOTE: None.
    '   WARNING: None.
    '--------------------------------------------------------------------------------
    Private Sub SagValueOut()

        ' Resets DrawP to 2000 by 1000, sets the window and menu captions for the current
        ' language, takes the sag text from SagValueClip, and draws it in one DrawString call.
        Dim gr As System.Drawing.Graphics
        Dim fnt As Font
        Dim brs As SolidBrush
        Dim strUnder As SizeF
        Dim Moji As String
        Dim Yd, Texthigh, MAX, XX, Y As Single

        strUnder = New SizeF()

        On Error GoTo ErrorHandler

        DrawP.Top = 0
        DrawP.Left = 0
        DrawP.Width = 2000
        DrawP.Height = 1000
        gr = AutoRedraw(Me.DrawP)       '再描画有

        'カーソルを砂時計にする
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        fnt = New System.Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        brs = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        gr.Clear(Color.White)

        ' This Moji is only measured to get Texthigh; SagValueClip then overwrites it with the
        ' full table, header included.
        Moji = vbCrLf & DEFINI.LensHeadder & vbCrLf
        'レンズヘッダ出力
        strUnder = gr.MeasureString(Moji, fnt)
        Texthigh = strUnder.Height
        Dim strWidth As Double = strUnder.Width

        If ComAnalysis.Language = "ENG" Then
            Me.Text = "Sag Values"
            MnuClose.Text = "Close"
            Copy.Text = "Copy"
        Else
            Me.Text = "サグ値"
            MnuClose.Text = "閉じる"
            Copy.Text = "コピー"
        End If

        ' Flag 1 makes SagValueClip only build the text, with no clipboard copy and no call back
        ' into this method.
        SagValueClip(Moji, 1)

        XX = 0
        ' Y is still 0 here, so the text starts one step down; for example, Texthigh = 48 gives
        ' CShort(52.8) = 53.
        Y = CShort(Y + Texthigh * 1.1)
        gr.DrawString(Moji, fnt, Brushes.Black, XX, Y)
        ' On the normal path the font and brush are disposed here before Exit Sub; ErrorHandler
        ' disposes them on the error path.
        fnt.Dispose()
        brs.Dispose()

        'カーソルを元に戻す
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub
        '--------------------------------------------------------------------------------
        '   ERROR HANDLER
        '--------------------------------------------------------------------------------
ErrorHandler:
        System.Windows.Forms.Cursor.Current = Cursors.Default
        If Not fnt Is Nothing Then fnt.Dispose()
        If Not brs Is Nothing Then brs.Dispose()
    End Sub

    '--------------------------------------------------------------------------------
    '   NAME:解析計算のクリップボードコピー
    '   NOTE: None.
    '   WARNING: None.
    '--------------------------------------------------------------------------------
    Private Sub LongClip(ByRef moji As String, ByRef WindowOutFlag As Integer)
        ' Builds the full analysis listing: the lens header, an optional image-position line, the
        ' focus shift, a chief-ray table with one row per field point, and an axial fan table for
        ' each wavelength. The text is copied to the clipboard for any flag, and flag 0 also shows
        ' the notice and calls LongOut.
        Dim i As Short
        Dim Keyword, Word As String
        Dim YY As Double
        Dim Ercode, j, jj As Short

        Word = ""

        On Error GoTo ErrorHandler

        'カーソルを砂時計にする
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        moji = DEFINI.LensHeadder & vbCrLf & vbCrLf
        '基準像面位置
        If ComAnalysis.DevelopMode = 1 Or ComAnalysis.DispBfPos = 1 Then   '開発モードの時
            If ComAnalysis.Language = "ENG" Then
                moji = moji & "Image Position: "
            Else
                moji = moji & "基準像面位置："
            End If
            ' When TH(Msurf) is negative, no "+" is written, because the formatted number carries
            ' its own minus sign; for example, 50 and -0.5 give "50.000-0.500".
            If DEFINI.Th(DEFINI.Msurf) >= 0 Then
                moji = moji & "TH(" & DEFINI.Msurf - 1 & ")+TH(" & DEFINI.Msurf & ") = " & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & "+" & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000") & vbCrLf
            Else
                moji = moji & "TH(" & DEFINI.Msurf - 1 & ")+TH(" & DEFINI.Msurf & ")=" & VB6.Format(DEFINI.Th(DEFINI.Msurf - 1), "0.000") & VB6.Format(DEFINI.Th(DEFINI.Msurf), "0.000") & vbCrLf
            End If
        End If

        'デフォーカス量
        YY = ComAnalysis.DefocusZ
        ' Zero is tested first because it would otherwise fall into the small-value branch. Values
        ' with magnitude of 1000 or more, or 0.001 or less, go to scientific notation: 0.0005
        ' gives "5.000E-04", while 12.3456 gives "12.346".
        If YY = 0 Then
            Keyword = YY.ToString("0.000")
        Else
            If Math.Abs(YY) >= 1000 Or Math.Abs(YY) <= 0.001 Then
                Keyword = YY.ToString("0.000E+00")
            Else
                Keyword = YY.ToString("0.000")
            End If
        End If
        If ComAnalysis.Language = "ENG" Then
            moji = moji & "Focus Shift = " & Keyword & vbCrLf
        Else
            moji = moji & "デフォーカス量＝" & Keyword & vbCrLf
        End If
        '基準像面位置、デフォーカス値
        moji = moji & vbCrLf

        '主光線データ
        If ComAnalysis.Language = "ENG" Then
            Keyword = "  ***** Chief Ray *****"
            moji = moji & Keyword & vbCrLf & vbCrLf
            moji = moji & "   No."
            ' RayAiming = 1 together with |TH(0)| of 1E8 or more is treated as light from
            ' infinity, and in that case the Japanese column heading names a field-angle ratio
            ' instead of an object-height ratio.
            If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 100000000.0 Then '平行光入射時
                moji = moji & "    Frac Field"
            Else
                moji = moji & "    Frac Field"
            End If
            moji = moji & "   Img Coord Y"
            moji = moji & "   Img Coord X"
            moji = moji & "  Field Sag Y "
            moji = moji & "  Field Sag X "
            moji = moji & "  %Distortion "
            ' The lateral-colour columns are added only for two or more and for three or more
            ' wavelengths; the row loop checks the same Nwave conditions, so the headings and
            ' values stay aligned.
            If DEFINI.Nwave >= 2 Then
                moji = moji & "  Lat Color2-1"
            End If
            If DEFINI.Nwave >= 3 Then
                moji = moji & "  Lat Color3-1"
            End If
        Else
            Keyword = "  ***** 主光線データ *****"
            moji = moji & Keyword & vbCrLf & vbCrLf
            moji = moji & "   No."
            If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 100000000.0 Then '平行光入射時
                moji = moji & "   Y比率視野角"
            Else
                moji = moji & "   Y比率物体高"
            End If
            moji = moji & "     Y像高    "
            moji = moji & "     X像高    "
            moji = moji & "    Y像面湾曲 "
            moji = moji & "    X像面湾曲 "
            moji = moji & "    %歪曲収差 "
            If DEFINI.Nwave >= 2 Then
                moji = moji & " 倍率色収差2-1"
            End If
            If DEFINI.Nwave >= 3 Then
                moji = moji & " 倍率色収差3-1"
            End If
        End If
        moji = moji & vbCrLf

        Dim YStr As String
        ' Each field point 1 to PLObjNbr gives one row, whose index is formatted "0.00" and padded
        ' to six characters (3 becomes "  3.00").
        For i = 1 To ComAnalysis.PLObjNbr
            YY = ComAnalysis.PLObjY(i)
            Keyword = VB6.Format(i, "0.00")
            moji = moji & Keyword.PadLeft(6)
            YY = ComAnalysis.PLObjY(i) '物体Y位置
            ' Table values use the same zero, scientific or fixed rule with thresholds of 10000
            ' and 0.0001 and six decimals, padded to 14 characters: 0.00005 gives "5.000E-05",
            ' while 2.5 gives "2.500000".
            If YY = 0 Then
                YStr = YY.ToString("0.000000")
            Else
                If Math.Abs(YY) >= 10000 Or Math.Abs(YY) <= 0.0001 Then
                    YStr = YY.ToString("0.000E+00")
                Else
                    YStr = YY.ToString("0.000000")
                End If
            End If
            moji = moji & YStr.PadLeft(14)
            ' A non-zero chief-ray error code replaces every remaining column of the row with a
            ' single message.
            Ercode = ComAnalysis.PLChiefErCode(i)
            If Ercode <> 0 Then
                If ComAnalysis.Language = "ENG" Then
                    YStr = "Chief Ray not found."
                Else
                    YStr = "主光線が見つかりません"
                End If

                moji = moji & "  " & YStr
            Else
                ' The Y image coordinate is read from the first-wavelength entry of PLColor.
                YY = ComAnalysis.PLColor(1, i) '実像高
                If YY = 0 Then
                    YStr = YY.ToString("0.000000")
                Else
                    If Math.Abs(YY) >= 10000 Or Math.Abs(YY) <= 0.0001 Then
                        YStr = YY.ToString("0.000E+00")
                    Else
                        YStr = YY.ToString("0.000000")
                    End If
                End If
                moji = moji & YStr.PadLeft(14)
                ' The X image coordinate column is set to 0 here, so it prints as 0.000000 on
                ' every row.
                YY = 0
                If YY = 0 Then
                    YStr = YY.ToString("0.000000")
                Else
                    If Math.Abs(YY) >= 10000 Or Math.Abs(YY) <= 0.0001 Then
                        YStr = YY.ToString("0.000E+00")
                    Else
                        YStr = YY.ToString("0.000000")
                    End If
                End If
                moji = moji & YStr.PadLeft(14)

                YY = ComAnalysis.PLAstY(i)
                If YY = 0 Then
                    YStr = YY.ToString("0.000000")
                Else
                    If Math.Abs(YY) >= 10000 Or Math.Abs(YY) <= 0.0001 Then
                        YStr = YY.ToString("0.000E+00")
                    Else
                        YStr = YY.ToString("0.000000")
                    End If
                End If
                moji = moji & YStr.PadLeft(14)

                YY = ComAnalysis.PLAstX(i)
                If YY = 0 Then
                    YStr = YY.ToString("0.000000")
                Else
                    If Math.Abs(YY) >= 10000 Or Math.Abs(YY) <= 0.0001 Then
                        YStr = YY.ToString("0.000E+00")
                    Else
                        YStr = YY.ToString("0.000000")
                    End If
                End If
                moji = moji & YStr.PadLeft(14)

                YY = ComAnalysis.PLDist(i)                 '%歪曲収差
                If YY = 0 Then
                    YStr = YY.ToString("0.000000")
                Else
                    If Math.Abs(YY) >= 10000 Or Math.Abs(YY) <= 0.0001 Then
                        YStr = YY.ToString("0.000E+00")
                    Else
                        YStr = YY.ToString("0.000000")
                    End If
                End If
                moji = moji & YStr.PadLeft(14)
                If DEFINI.Nwave >= 2 Then
                    YY = ComAnalysis.PLColor(2, i) '倍率色収差2-1
                    If YY = 0 Then
                        YStr = YY.ToString("0.000000")
                    Else
                        If Math.Abs(YY) >= 10000 Or Math.Abs(YY) <= 0.0001 Then
                            YStr = YY.ToString("0.000E+00")
                        Else
                            YStr = YY.ToString("0.000000")
                        End If
                    End If
                    moji = moji & YStr.PadLeft(14)
                End If
                If DEFINI.Nwave >= 3 Then
                    YY = ComAnalysis.PLColor(3, i) '倍率色収差3-1
                    If YY = 0 Then
                        YStr = YY.ToString("0.000000")
                    Else
                        If Math.Abs(YY) >= 10000 Or Math.Abs(YY) <= 0.0001 Then
                            YStr = YY.ToString("0.000E+00")
                        Else
                            YStr = YY.ToString("0.000000")
                        End If
                    End If
                    moji = moji & YStr.PadLeft(14)
                End If
            End If
            moji = moji & vbCrLf
        Next i

        moji = moji & vbCrLf
        If ComAnalysis.Language = "ENG" Then
            moji = moji & "  ***** On-Axis FAN Londitudinal Aberration *****" & vbCrLf & vbCrLf
        Else
            moji = moji & "  ***** 軸上球面収差 *****" & vbCrLf & vbCrLf
        End If

        'タイトル
        For j = 1 To DEFINI.Nwave
            If ComAnalysis.Language = "ENG" Then
                moji = moji & "  --- Wave No." & j & " ---" & vbCrLf
                moji = moji & "  Ray#"
                moji = moji & "    Frac Coord"
                moji = moji & "      Ap Coord"
                moji = moji & "          LAY " & vbCrLf
            Else
                moji = moji & "  --- 第" & j & "波長 ---" & vbCrLf
                moji = moji & "   No."
                moji = moji & "     Y開口比率"
                moji = moji & "   　Y開口座標"
                moji = moji & "          LAY " & vbCrLf
            End If

            For i = 1 To ComAnalysis.PLAxRayNbr

                Keyword = VB6.Format(i, "0")
                moji = moji & Keyword.PadLeft(6)

                YY = ComAnalysis.PLAxialY(i)  '軸上Y位置
                If YY = 0 Then
                    Keyword = YY.ToString("0.000000")
                Else
                    If Math.Abs(YY) >= 10000 Or Math.Abs(YY) <= 0.0001 Then
                        Keyword = YY.ToString("0.000E+00")
                    Else
                        Keyword = YY.ToString("0.000000")
                    End If
                End If
                moji = moji & Keyword.PadLeft(14)
                YY = ComAnalysis.PLFanYref(i) '開口座標
                If YY = 0 Then
                    Keyword = YY.ToString("0.000000")
                Else
                    If Math.Abs(YY) >= 10000 Or Math.Abs(YY) <= 0.0001 Then
                        Keyword = YY.ToString("0.000E+00")
                    Else
                        Keyword = YY.ToString("0.000000")
                    End If
                End If
                moji = moji & Keyword.PadLeft(14)
                ' A non-zero fan error code replaces the LAY value with a message; codes 1, 2, 4,
                ' 6, 7 and 10 each have their own text, and the text names the surface from
                ' PLFanYErSurf.
                Ercode = ComAnalysis.PLFanYErCode(j, i)
                If Ercode <> 0 Then
                    If ComAnalysis.Language = "ENG" Then
                        If Ercode = 1 Then
                            YStr = " Ray does not intersect the surface " & ComAnalysis.PLFanYErSurf(j, i) & "."
                        End If
                        If Ercode = 2 Then
                            YStr = " Cannot find the intersection with asphric surface " & ComAnalysis.PLFanYErSurf(j, i) & "."
                        End If
                        If Ercode = 4 Then
                            YStr = " Total Reflection ocurred at surface " & ComAnalysis.PLFanYErSurf(j, i) & "."
                        End If
                        If Ercode = 6 Then
                            YStr = " Ray intersects out of the clear aperture at surface " & ComAnalysis.PLFanYErSurf(j, i) & "."
                        End If
                        If Ercode = 7 Then
                            YStr = " Ray intersect into the obstruction area at surface " & ComAnalysis.PLFanYErSurf(j, i) & "."
                        End If
                        If Ercode = 10 Then
                            YStr = " Chief Ray not found. "
                        End If
                    Else
                        If Ercode = 1 Then
                            YStr = " 第" & ComAnalysis.PLFanYErSurf(j, i) & "面で光線が面と交わりません"
                        End If
                        If Ercode = 2 Then
                            YStr = " 第" & ComAnalysis.PLFanYErSurf(j, i) & "面で非球面との交点が見つかりません"
                        End If
                        If Ercode = 4 Then
                            YStr = " 第" & ComAnalysis.PLFanYErSurf(j, i) & "面で屈折面で全反射しました"
                        End If
                        If Ercode = 6 Then
                            YStr = " 第" & ComAnalysis.PLFanYErSurf(j, i) & "面で有効径の外に入射しました"
                        End If
                        If Ercode = 7 Then
                            YStr = " 第" & ComAnalysis.PLFanYErSurf(j, i) & "面で遮蔽の中に入射しました"
                        End If
                        If Ercode = 10 Then
                            YStr = " 第" & ComAnalysis.PLFanYErSurf(j, i) & "面で入射光のテレセントリック指定時、有効径考慮した開口中心光線が見つかりません"
                        End If
                    End If
                    moji = moji & YStr
                Else
                    YY = ComAnalysis.PLFanLAY(j, i) 'LAY
                    If YY = 0 Then
                        Keyword = YY.ToString("0.000000")
                    Else
                        If Math.Abs(YY) >= 10000 Or Math.Abs(YY) <= 0.0001 Then
                            Keyword = YY.ToString("0.000E+00")
                        Else
                            Keyword = YY.ToString("0.000000")
                        End If
                    End If
                    moji = moji & Keyword.PadLeft(14)
                End If
                moji = moji & vbCrLf
            Next i
        Next j

        'クリップボードにコピー
        My.Computer.Clipboard.Clear()
        ' Unlike SagValueClip, this copy happens before the flag is checked, so flag 1 also
        ' replaces the clipboard contents.
        My.Computer.Clipboard.SetText(moji)

        If WindowOutFlag = 0 Then

            'カーソルを元に戻す
            System.Windows.Forms.Cursor.Current = Cursors.Default

            If ComAnalysis.Language = "ENG" Then
                Word = "Copied to clipboard." + vbCrLf
            Else
                Word = "クリップボードに表示内容をコピーしました。" + vbCrLf
            End If
            MsgBox(Word, MsgBoxStyle.OkOnly, DEFINI.AppName)

            ' LongOut is called only after the notice is dismissed, because MsgBox blocks until
            ' the user closes it.
            Call LongOut()

        End If

        'カーソルを元に戻す
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub
        '--------------------------------------------------------------------------------
        '   ERROR HANDLER
        '--------------------------------------------------------------------------------
ErrorHandler:
        ' On error only the cursor is restored, and the clipboard keeps its previous contents
        ' unless the copy had already run.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

End Class
