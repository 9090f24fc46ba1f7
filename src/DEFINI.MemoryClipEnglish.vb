' Builds a fixed-width text table of the rows held in DataMemory. It then either copies the table
' to the clipboard or draws it on the Hyouji form's DrawP surface. MemoryClip_English writes
' LensHeadder, then a title row whose columns depend on Mokuteki, Gunsu, YugenFlag and GrpAnaType,
' then one line for each row from 1 to MaxDataMemory. MemoryOut prepares the form, caption and
' drawing surface, and calls MemoryClip_English or MemoryClip with WindowOutFlag 1 so the text
' comes back in Moji. Both routines read the same module-level state, so the columns in DataMemory
' must match the title row chosen for the current Mokuteki.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module DEFINI

    ''' <summary>
    ''' Moji is overwritten, not appended to, and holds the finished table on return. WindowOutFlag
    ''' 0 also puts the table on the clipboard. Title fields are mostly 13 characters wide, and each
    ''' printed data column fills one 13-character field. Adding a title column for a case therefore
    ''' needs a matching change to Cols, IsSkip or the j = 2 composites below.
    ''' </summary>
    Public Sub MemoryClip_English(ByRef Moji As String, ByRef WindowOutFlag As Integer)
        Dim V As Double
        Dim LS, Momo As String
        Dim i, j As Short
        Dim Cols As Short
        Dim IsSkip As Short
        Dim Buf As String
        Dim StrPart1, StrPart2, StrPart3 As String
        Dim PPos As String

        ' Any runtime error jumps to the label at the end, which only restores the cursor. Moji
        ' then keeps whatever part of the table was already built, and nothing is copied.
        On Error GoTo NokoriWakaranNaiErr

        Cursor.Current = Cursors.WaitCursor

        'モデル名などをコピペする

        Moji = LensHeadder & vbCrLf

        '物体距離の記録の有無//共通のメニュー

        With Hyouji
            ' The Hyouji button captions are set to English on every call, whether the text goes
            ' to the window or to the clipboard.
            ._Modoru_1.Text = "Close"
            .Copy.Text = "Copy"
            .SaveLensPosition.Text = "Save_To_File"
            .MovePlot.Text = "Plot_Positions"
        End With

        '項目タイトルをコピペする//英語のメニュー
        Moji = Moji & "   No."
        ' The first column title depends on Mokuteki alone. For a value other than 1 to 4 or 11,
        ' LS stays Nothing and the concatenation adds no text.
        If Mokuteki = 1 Then LS = " Obj Distance"     '物体距離
        If Mokuteki = 2 Then LS = "    Component"     '分割されたレンズ
        If Mokuteki = 3 Then LS = " O-I Distance"     'component を動かしていない時の物体距離
        If Mokuteki = 4 Then LS = " O-I Distance"     'component を動かした追加
        If Mokuteki = 11 Then LS = " Obj Distance"    '物体距離
        Moji = Moji & LS

        'Surface numberの欄
        If Mokuteki = 1 And Gunsu = 2 And YugenFlag = 0 Then
            Moji = Moji & "    Srf Nbr i"                      '2群で無限遠方物点の時 
        ElseIf Mokuteki = 1 And Gunsu = 3 And YugenFlag = 0 Then
            Moji = Moji & "    Srf iA,iB"                      '3群で無限遠方物点の時 
        ElseIf Mokuteki = 1 And Gunsu = 4 And YugenFlag = 0 Then
            Moji = Moji & " Srf iA,iB,iC"                      '4群で無限遠方物点の時 
        ElseIf Mokuteki = 11 And Gunsu = 4 And YugenFlag = 0 Then
            Moji = Moji & " Srf iA,iB,iC"                      '4群で有限距離の時 
        End If

        ' Th(i) or Th(iA) titles the first thickness column. Mokuteki 2, 3 and 4 overwrite LS just
        ' below, so those cases never use the value set here.
        If Mokuteki = 1 And Gunsu = 2 And YugenFlag = 0 Then
            LS = "        Th(i)"                      '2群で無限遠方物点の時 
        ElseIf Mokuteki = 1 And Gunsu = 3 And YugenFlag = 0 Then
            LS = "   　  Th(iA)"                      '3群で無限遠方物点の時 
        ElseIf Mokuteki = 1 And Gunsu = 4 And YugenFlag = 0 Then
            LS = " 　　　Th(iA)"                      '4群で無限遠方物点の時 
        ElseIf Mokuteki = 11 And Gunsu = 4 And YugenFlag = 0 Then
            LS = "       Th(iA)"                      '4群で有限距離点の時
        End If

        If Mokuteki = 2 Then LS = "     Front PP"           '部分解析の時
        If Mokuteki = 3 Then LS = "  Fix Srf Nbr"
        If Mokuteki = 4 Then LS = " 　 Move i-j"
        Moji = Moji & LS


        If Mokuteki = 4 Then Moji = Moji & "     Movement"
        ' With two groups only Total Th follows. Every other case takes the Else branch, which
        ' adds two more per-case columns, such as Back PP and Front Focus for Mokuteki 2.
        If Mokuteki = 1 And Gunsu = 2 Then
            If YugenFlag = 0 Then LS = "     Total Th"
            Moji = Moji & LS

        Else

            If Mokuteki = 1 And Gunsu = 3 Then LS = "       Th(iB)"
            If Mokuteki = 1 And Gunsu = 4 Then LS = "       Th(iB)"
            If Mokuteki = 2 Then LS = "      Back PP"
            If Mokuteki = 3 Then LS = "      Orig Th"
            If Mokuteki = 4 Then LS = "      Th(i-1)"

            If Mokuteki = 11 And Gunsu = 4 Then LS = "       Th(iB)"
            Moji = Moji & LS

            If Mokuteki = 1 And Gunsu = 4 Then
                Moji = Moji & "       Th(iC)"
            ElseIf Mokuteki = 2 Then
                Moji = Moji & "  Front Focus"
            ElseIf Mokuteki = 3 Then
                Moji = Moji & "     Movement"
            ElseIf Mokuteki = 4 Then
                Moji = Moji & "        Th(j)"
            ElseIf Mokuteki = 11 And Gunsu = 4 Then
                Moji = Moji & "       Th(iC)"
            End If

        End If
        ' These two movement columns are filled in the data loop from values computed at j = 8 and
        ' 9, not read directly from DataMemory.
        If Mokuteki = 11 And Gunsu = 4 Then
            Moji = Moji & "  G2 Movement"     '4群のG2のズーム移動量
            Moji = Moji & "  G3 Movement"     '4群のG3のズーム移動量
        End If


        If Mokuteki = 1 And Gunsu = 3 Then
            If YugenFlag = 0 Then
                Moji = Moji & "     Total Th"
            End If

        ElseIf Mokuteki = 1 And Gunsu = 4 Then
            If YugenFlag = 0 Then
                Moji = Moji & "     Total Th"
            End If

        ElseIf Mokuteki = 11 And Gunsu = 4 Then
            If YugenFlag = 0 Then
                Moji = Moji & "     Total Th"
            End If
        End If

        ' Mokuteki 4 gets no column here; its distance columns are added together with those of
        ' Mokuteki 3 just below.
        If Mokuteki = 1 Then LS = "   Image Dist"
        If Mokuteki = 2 Then LS = "   Back Focus"
        If Mokuteki = 3 Then LS = "       New Th"
        If Mokuteki = 11 Then LS = "  Image Dist"

        If Not Mokuteki = 4 Then
            Moji = Moji & LS
        End If

        If Mokuteki = 3 Or Mokuteki = 4 Then
            LS = " Obj Distance"
            Moji = Moji & LS

            LS = "     Total Th"
            Moji = Moji & LS

            LS = "   Image Dist"
            Moji = Moji & LS
        End If

        ' E.F.L. ends the title row for Mokuteki 1 and 11, and for Mokuteki 2 with GrpAnaType 0.
        ' The other cases go on to Mag or to the bracketed columns and end the line there.
        LS = "       E.F.L."
        If Mokuteki = 1 And Gunsu = 2 And YugenFlag = 0 Then
            Moji = Moji & LS & vbCrLf
        ElseIf Mokuteki = 1 Then
            Moji = Moji & LS & vbCrLf
        ElseIf Mokuteki = 11 Then
            Moji = Moji & LS & vbCrLf
        End If

        If Mokuteki = 2 And Not GrpAnaType = 0 Then
            Moji = Moji & LS
        ElseIf Mokuteki = 2 And GrpAnaType = 0 Then
            Moji = Moji & LS & vbCrLf
        End If
        If Mokuteki = 3 Then Moji = Moji & LS
        If Mokuteki = 4 Then Moji = Moji & LS

        ' The empty branches leave out the Mag column for these four layouts. Mokuteki 3 and 4
        ' always end their title row with Mag.
        If Mokuteki = 1 And Gunsu = 2 And YugenFlag = 0 Then
        ElseIf Mokuteki = 1 And Gunsu = 3 And YugenFlag = 0 Then
        ElseIf Mokuteki = 1 And Gunsu = 4 And YugenFlag = 0 Then
        ElseIf Mokuteki = 11 And Gunsu = 4 And YugenFlag = 0 Then
        Else
            If Mokuteki = 1 Or Mokuteki = 3 Or Mokuteki = 4 Then
                LS = "      Mag    "
                Moji = Moji & LS & vbCrLf
            End If
        End If

        ' When GrpAnaType is nonzero, four bracketed columns follow, and the one matching
        ' GrpAnaType is marked with an asterisk; for example, GrpAnaType 3 gives [*Img Dist].
        If Mokuteki = 2 And Not GrpAnaType = 0 Then
            LS = "        [Mag]"
            If GrpAnaType = 1 Then LS = "      [*MMag]"
            Moji = Moji & LS

            LS = "   [Obj Dist]"
            If GrpAnaType = 2 Then LS = "  [*Obj Dist]"
            Moji = Moji & LS

            LS = "   [Img Dist]"
            If GrpAnaType = 3 Then LS = "  [*Img Dist]"
            Moji = Moji & LS

            LS = "   [O-I Dist]"
            If GrpAnaType = 4 Then LS = "  [*O-I Dist]"
            Moji = Moji & LS & vbCrLf
        End If

        ' With MaxDataMemory below 1, only the header and title row are produced.
        If Not MaxDataMemory < 1 Then

            '数字のある行
            For i = 1 To MaxDataMemory

                'ナンバー
                LS = VB6.Format(i, "####0")
                ' For Mokuteki 11 the rows are numbered from 0. The first row, which the movement
                ' columns use as their reference, therefore shows as 0.
                If Mokuteki = 11 Then
                    LS = VB6.Format(i - 1, "####0")
                End If
                ' Format with @@@@@ right-aligns the number in five characters, and PadLeft adds
                ' one more. This gives a 6-character field under the 6-character No. title; for
                ' example, i = 3 gives five spaces and then 3.
                LS = VB6.Format(LS, "@@@@@")
                Moji = Moji & (LS.PadLeft(6))

                ' Cols is the highest DataMemory column index read for this row, not the number of
                ' printed fields, because columns merged into the j = 2 composite are skipped. For
                ' example, Mokuteki 1 with Gunsu 4 reads 10 columns but prints 8.
                Cols = 7
                If Mokuteki = 1 And Gunsu = 2 Then
                    Cols = 6
                ElseIf Mokuteki = 1 And Gunsu = 3 Then
                    Cols = 8
                ElseIf Mokuteki = 1 And Gunsu = 4 Then
                    Cols = 10
                ElseIf Mokuteki = 11 And Gunsu = 4 Then
                    Cols = 12
                Else

                End If

                ' These overrides come after the Gunsu checks, so they win for Mokuteki 2, 3 and
                ' 4. Mokuteki 2 with GrpAnaType 0 keeps the default of 7.
                If Mokuteki = 2 And Not GrpAnaType = 0 Then Cols = 11
                If Mokuteki = 3 Then Cols = 10
                If Mokuteki = 4 Then Cols = 11


                '個々の数値
                For j = 1 To Cols

                    ' IsSkip marks columns already printed inside the j = 2 composite. For
                    ' Mokuteki 2 it also marks column 1, which that composite reads. A skipped
                    ' column adds nothing to the line.
                    IsSkip = 0
                    If Mokuteki = 1 And Gunsu = 3 And j = 3 Then
                        IsSkip = 1

                    ElseIf Mokuteki = 1 And Gunsu = 4 And j = 3 Then
                        IsSkip = 1
                    ElseIf Mokuteki = 1 And Gunsu = 4 And j = 4 Then
                        IsSkip = 1
                    ElseIf Mokuteki = 2 And j = 1 Then
                        IsSkip = 1
                    ElseIf Mokuteki = 4 And j = 3 Then
                        IsSkip = 1
                    ElseIf Mokuteki = 11 And Gunsu = 4 And j = 3 Then
                        IsSkip = 1
                    ElseIf Mokuteki = 11 And Gunsu = 4 And j = 4 Then
                        IsSkip = 1

                    ElseIf Mokuteki = 11 And Gunsu = 4 And j >= 8 Then
                        ' Column 8 shows how far the value under Th(iA), DataMemory column 5, has
                        ' moved from row 1. Column 9 adds the change of column 6, under Th(iB).
                        ' Columns 10 to 12 print DataMemory columns 8 to 10. Example: row 1 holds
                        ' 10 and 20 and row i holds 12 and 17, so the fields show 2 and 2 + (-3) =
                        ' -1.
                        If j = 8 Then
                            V = DataMemory(i, 5) - DataMemory(1, 5)
                        ElseIf j = 9 Then

                            V = DataMemory(i, 5) - DataMemory(1, 5)
                            V = V + DataMemory(i, 6) - DataMemory(1, 6)

                        ElseIf j = 10 Or j = 11 Or j = 12 Then
                            V = DataMemory(i, j - 2)
                        End If
                        Buf = RSet(LenDot6format(V), 13)

                    Else
                        ' Every other column starts as the LenDot6format text of its value. The
                        ' branches below replace the j = 2 field with whole numbers, and in the
                        ' merged cases they also read the following columns, which IsSkip then
                        ' suppresses.
                        V = DataMemory(i, j)
                        Buf = LenDot6format(V)

                        ' Surface numbers are held as Double and printed with format 0, which
                        ' rounds to a whole number with no decimals.
                        If Mokuteki = 1 And Gunsu = 2 And j = 2 Then
                            Buf = DataMemory(i, j).ToString("0")

                        ElseIf Mokuteki = 1 And Gunsu = 3 And j = 2 Then
                            StrPart1 = DataMemory(i, j).ToString("0")
                            StrPart2 = DataMemory(i, j + 1).ToString("0")
                            Buf = StrPart1 & " " & StrPart2

                        ElseIf Mokuteki = 1 And Gunsu = 4 And j = 2 Then
                            StrPart1 = DataMemory(i, j).ToString("0")
                            StrPart2 = DataMemory(i, j + 1).ToString("0")
                            StrPart3 = DataMemory(i, j + 2).ToString("0")
                            Buf = StrPart1 & " " & StrPart2 & " " & StrPart3

                        ElseIf Mokuteki = 2 And j = 2 Then
                            ' The component range is read from columns 1 and 2 and shown as two
                            ' 3-wide numbers joined by " -"; for example, 3 and 8 give "  3 -  8".
                            StrPart1 = RSet(DataMemory(i, 1).ToString("0"), 3)
                            StrPart2 = RSet(DataMemory(i, 2).ToString("0"), 3)
                            Buf = StrPart1 & " -" & StrPart2

                        ElseIf Mokuteki = 3 And j = 2 Then
                            Buf = DataMemory(i, 2).ToString("0")

                        ElseIf Mokuteki = 4 And j = 2 Then
                            ' Mokuteki 4 builds the same i-j form from columns 2 and 3, which is
                            ' why j = 3 is skipped for it.
                            StrPart1 = RSet(DataMemory(i, 2).ToString("0"), 3)
                            StrPart2 = RSet(DataMemory(i, 3).ToString("0"), 3)
                            Buf = StrPart1 & " -" & StrPart2

                        ElseIf Mokuteki = 11 And Gunsu = 4 And j = 2 Then
                            StrPart1 = DataMemory(i, j).ToString("0")
                            StrPart2 = DataMemory(i, j + 1).ToString("0")
                            StrPart3 = DataMemory(i, j + 2).ToString("0")
                            Buf = StrPart1 & " " & StrPart2 & " " & StrPart3
                        End If

                    End If

                    ' Each printed field is right-aligned to 13 characters. Only j = Cols ends the
                    ' line, so Cols must not be a skipped column, or the row would run on into the
                    ' next one.
                    If IsSkip = 0 Then
                        Buf = RSet(Buf, 13)

                        If j = Cols Then
                            Moji = Moji & Buf & vbCrLf
                        End If
                        If j < Cols Then
                            Moji = Moji & Buf
                        End If

                    End If

                Next

            Next

        End If

        Cursor.Current = Cursors.Default          'カーソルを元に戻す

        'ウインドウ出力でなかったら//■0408
        If WindowOutFlag = 0 Then
            ' Only WindowOutFlag 0 reaches the clipboard and the confirmation message. MemoryOut
            ' passes 1 and simply uses the text left in Moji.
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(Moji)
            Cursor.Current = System.Windows.Forms.Cursors.Default    'カーソルを元に戻す
            Momo = "List was copied to clipboard" & vbCrLf
            MsgBox(Momo, , AppName)
        End If

        ' Exit Sub keeps the normal path from falling into the error label below.
        Exit Sub
NokoriWakaranNaiErr:
        Cursor.Current = System.Windows.Forms.Cursors.Default    'カーソルを元に戻す

        Exit Sub
    End Sub
    ''' <summary>
    ''' Shows Hyouji and draws the table on DrawP. It sets the caption, enlarges DrawP from a
    ''' measured line height, and gets the text from one of the table routines with WindowOutFlag 1.
    ''' It then draws the whole text as one block.
    ''' </summary>
    Public Sub MemoryOut() 'data の表示

        Dim Kirikae As Double
        Dim LineHeight As Double
        Dim LineBubunHeight As Double
        Dim LastLineY As Double
        Dim gr As Graphics
        Dim Point1 As Font
        Dim SB As SolidBrush
        Dim SF As SizeF

        Dim R As Double
        Dim T As Double
        Dim Pt1 As Integer  '文字列を印刷するときの左上座標
        Dim Pt2 As Integer  '文字列を印刷するときの左上座標

        Dim Moji As String
        Dim LineWidth As Double

        SF = New SizeF
        Moji = ""

        On Error GoTo NokoriWakaranNaiErr

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor    'マウスポインタを砂時計にする
        Hyouji.Show()

        'パレット初期化
        gr = AutoRedraw(Hyouji.DrawP)
        Point1 = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        SB = New SolidBrush(Color.Black)
        gr.Clear(Color.White)

        'ウインドウタイトル
        Select Case Mokuteki  'ここでこれを示せばReplotに持っていけるか
            Case 1    '物体距離
                If ComAnalysis.Language = "ENG" Then
                    Hyouji.Text = "Zoom Position"                  'Form Caption asign
                Else
                    Hyouji.Text = "ポジション探索の表示"                  'Form Caption asign
                End If
            Case 2    '分割されたレンズ    部分解析
                If ComAnalysis.Language = "ENG" Then
                    Hyouji.Text = "Component Analysis"                  'Form Caption asign
                Else
                    Hyouji.Text = "部分解析データの表示"                  'Form Caption asign
                End If
            Case 3    '確定している場合
                If ComAnalysis.Language = "ENG" Then
                    Hyouji.Text = "Finite Position"                  'Form Caption asign
                Else
                    Hyouji.Text = "近距離補正データの表示"                  'Form Caption asign
                End If
            Case 4    '確定している場合
                If ComAnalysis.Language = "ENG" Then
                    Hyouji.Text = "Finite Position (Move Inner Component)"             'Form Caption asign
                Else
                    Hyouji.Text = "近距離補正(内部移動)の表示"                  'Form Caption asign
                End If
            Case 11    '物体距離
                If ComAnalysis.Language = "ENG" Then
                    Hyouji.Text = "Zoom Position"                  'Form Caption asign
                Else
                    Hyouji.Text = "ズームレンズ移動量表示"        'Form Caption asign
                End If
        End Select

        ' The line height is measured from 16 letters followed by two line breaks, in the same
        ' font used for drawing. Moji is reused for this and is then overwritten by the table
        ' routine.
        Moji = "ABCDEFGHIJKLMNOP"
        Moji = Moji & vbCrLf
        Moji = Moji & vbCrLf        '1段にする
        SF = gr.MeasureString(Moji, Point1)
        LineWidth = SF.Width
        LineBubunHeight = SF.Height
        LineHeight = LineBubunHeight  '※縦にを二重にする
        ' LastLineY estimates the table height as the measured height times the row count times
        ' 1.2; for example, a 30-unit measure and 20 rows give 720. DrawP is only enlarged here,
        ' before drawing, never shrunk.
        LastLineY = LineHeight * MaxDataMemory * 1.2     'この行では最後の行のY座標を求めている

        If LastLineY >= Hyouji.DrawP.Height Then Hyouji.DrawP.Height = LastLineY         '書き込み前に少しでも先にサイズを広げてしまう

        ' Both routines are passed 1, which for MemoryClip_English means the text is returned in
        ' Moji without touching the clipboard.
        If ComAnalysis.Language = "ENG" Then
            MemoryClip_English(Moji, 1)
        Else
            MemoryClip(Moji, 1)                          'Cliipboard中身作り
        End If

        '見出し文字列
        R = Pt1
        T = 50
        gr.DrawString(Moji, Point1, Brushes.Black, R, T)
        ' The font and brush are disposed here on success. The error path disposes them as well,
        ' checking for Nothing first because the error may occur before they are created.
        Point1.Dispose()
        SB.Dispose()

        Cursor.Current = System.Windows.Forms.Cursors.Default    'マウスポインタは砂時計ではなくデフォルトになる
        Exit Sub

NokoriWakaranNaiErr:
        If Not Point1 Is Nothing Then Point1.Dispose()
        If Not SB Is Nothing Then SB.Dispose()
        Cursor.Current = System.Windows.Forms.Cursors.Default    'マウスポインタは砂時計ではなくデフォルトになる
        ' The error path also closes file number 9. It gives error 76, path not found, its own
        ' message, and any other error gets a general message naming MemoryOut.
        FileClose(9)
        If Err.Number = 76 Then
            MsgBox("パスが見つかりません。", , AppName)
        Else
            MsgBox("予期しないエラーが発生しました--MemoryOut", , AppName)
        End If
    End Sub

End Module
