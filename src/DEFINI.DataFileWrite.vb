' Validates the shared coordinate arrays Xdata and Xdatb before two-dimensional fitting, and
' writes data to disk. D3DataCheck and CheckDoubleValue both scan points 1 to the given count and
' return 999 after showing a message when the data is unusable. WriteDataFile reads rows from the
' "Lens" grid on the MIVIRO form into AspDataFile through file number 9, then puts that path in
' the form title. WriteLensFile may clear a read-only attribute after asking, then opens file
' number 6 so Out330 can write the contents.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Partial Module DEFINI

    '.Def 定義モジュール（MIVIRO.EXE共通）
    ''' <summary>
    ''' Returns 0 when both x1 (Xdata) and x2 (Xdatb) hold at least two distinct values among points
    ''' 1 to temNOBS; otherwise shows a message and returns 999. Distinct values are collected from
    ''' index 1 in XCdata and XCdatb, so those arrays need room for temNOBS entries.
    ''' </summary>
    Public Function D3DataCheck(ByRef temNOBS As Integer) As Object
        Dim j, m As Double
        Dim i, k As Short
        Dim NOBS1 As Short
        Dim NOBS2 As Short
        Dim ierr, ier1, ier2 As Short
        Dim tempNOBS As Short
        Dim i1, i2 As Short
        Dim Syf1, Syf2 As Short
        Dim Mssg As String

        D3DataCheck = 0

        '1.0 x1方向に異なる座標が幾つあるか，数える
        ierr = 0
        tempNOBS = temNOBS
        i1 = 1
        ' Builds the distinct x1 values with a linear search of those found so far. For example,
        ' Xdata = 1, 1, 2 gives XCdata = 1, 2 and NOBS1 = 2.
        Do While i1 <= tempNOBS
            j = Xdata(i1)
            k = 0
            If ierr >= 1 Then
                For i = 1 To ierr
                    If j = XCdata(i) Then
                        k = 1
                        Exit For
                    End If
                Next i
            End If
            If k = 0 Then
                ierr = ierr + 1
                XCdata(ierr) = j
            End If
            i1 = i1 + 1
        Loop
        NOBS1 = ierr

        '2.0 x2方向に異なる座標が幾つあるか，数える
        ierr = 0
        i2 = 0
        i2 = 1
        ' Repeats the same distinct-value count for x2, reusing ierr as the running count of
        ' entries in XCdatb.
        Do While i2 <= tempNOBS
            m = Xdatb(i2)
            k = 0
            If ierr >= 1 Then
                For i = 1 To ierr
                    If m = XCdatb(i) Then
                        k = 1
                        Exit For
                    End If
                Next i
            End If
            If k = 0 Then
                ierr = ierr + 1
                XCdatb(ierr) = m
            End If
            i2 = i2 + 1
        Loop
        NOBS2 = ierr

        '3.0 座標が異なる点が最低２つあるかどうか？
        If NOBS2 < 2 Or NOBS1 < 2 Then
            Mssg = "二次元の関数近似やスプライン補間のためには、x1方向に異なる座標、"
            Mssg = Mssg + vbCrLf + "x2方向に異なる座標が各々少なくとも二つ必要です。 "
            MsgBox(Mssg, , AppName)
            Return 999
        End If

    End Function
    Public Sub WriteDataFile()
        'データー書き込み
        Dim i As Short
        Dim went, DAT1, DAT2, DAT3 As Object
        Dim DAT10, DAT20, DAT30 As Object

        On Error GoTo Err_Renamed
        ' The output order is the title, AspD3data, NOBS, then one line per point. A reader of
        ' this file must expect the same order.
        FileOpen(9, AspDataFile, OpenMode.Output)
        PrintLine(9, Asp_Title)
        went = VB6.Format(NOBS, "####0")
        went = VB6.Format(went, "@@@@@")
        PrintLine(9, AspD3data)
        PrintLine(9, NOBS)
        For i = 1 To NOBS
            CObj(MIVIRO.Controls("Lens")).Row = i
            CObj(MIVIRO.Controls("Lens")).Col = 1
            ' Val yields 0 for empty or non-numeric cell text, so such cells are written as the
            ' fixed zero string below.
            DAT10 = Val(CObj(MIVIRO.Controls("Lens")).Text)
            If DAT10 <> 0 Then
                ' The sixteen "@" placeholders pad the cell text to sixteen characters. The
                ' literal zero string is also sixteen characters, so the columns stay aligned.
                DAT1 = VB6.Format(CObj(MIVIRO.Controls("Lens")).Text, "@@@@@@@@@@@@@@@@")
            ElseIf DAT10 = 0.0 Then
                DAT1 = "        0.000000"
            End If
            CObj(MIVIRO.Controls("Lens")).Col = 2
            DAT20 = Val(CObj(MIVIRO.Controls("Lens")).Text)
            If DAT20 <> 0 Then
                DAT2 = VB6.Format(CObj(MIVIRO.Controls("Lens")).Text, "@@@@@@@@@@@@@@@@")
            ElseIf DAT20 = 0.0 Then
                DAT2 = "        0.000000"
            End If
            ' A third column is read only when AspD3data is 2. Other values of AspD3data write no
            ' data lines, although NOBS is still written.
            If AspD3data = 2 Then
                CObj(MIVIRO.Controls("Lens")).Col = 3
                DAT30 = Val(CObj(MIVIRO.Controls("Lens")).Text)
                If DAT30 <> 0.0 Then
                    DAT3 = VB6.Format(CObj(MIVIRO.Controls("Lens")).Text, "@@@@@@@@@@@@@@@@")
                ElseIf DAT30 = 0.0 Then
                    DAT3 = "        0.000000"
                End If
            End If

            If AspD3data = 1 Then
                PrintLine(9, SPC(1), DAT1, SPC(1), DAT2)
            ElseIf AspD3data = 2 Then
                PrintLine(9, SPC(1), DAT1, SPC(1), DAT2, SPC(1), DAT3)
            End If
        Next i
        FileClose(9)
        AspFilePath = AspDataFile
        ' The title shows the path just saved. DemoFlag other than 0 inserts " Lite" before it.
        MIVIRO.Text = AppName & " " & ComAnalysis.ProgType & " [" + AspFilePath + "]"
        If DemoFlag <> 0 Then
            MIVIRO.Text = AppName & " " & ComAnalysis.ProgType & " Lite" & " [" + AspFilePath + "]"
        End If
        Exit Sub

Err_Renamed:
        ' Closing file 9 here releases the handle whichever step failed. Error 53 means the file
        ' was not found and 76 means the path was not found.
        FileClose(9)
        If Err.Number = 53 Then
            MsgBox("ファイルが見つかりません。(WriteDataFile)", , AppName)
        ElseIf Err.Number = 76 Then
            MsgBox("パスが見つかりません。(WriteDataFile)", , AppName)
        Else
            MsgBox("ファイルエラー #" & CStr(Err.Number) & "(WriteDataFile)", , AppName)
        End If
    End Sub
    Public Sub WriteLensFile()
        'データファイル（*.dat）の書き込み
        Dim attr As FileAttributes
        Dim check As String

        On Error GoTo ERR_Renamed

        ' When the file does not exist, attr stays 0, so the read-only branch is skipped.
        If File.Exists(LensDataFile) Then attr = File.GetAttributes(LensDataFile) '属性を数値化
        If (attr And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
            'すでに読み取り専用がセットされている場合
            check = MsgBox("読み取り専用属性があります。" & vbLf & "読み取り専用属性を削除していいですか", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, Nothing)
            ' Cancel leaves the file and its attribute unchanged and writes nothing.
            If check = MsgBoxResult.Cancel Then Exit Sub '処理中止
            File.SetAttributes(LensDataFile, attr And (Not FileAttributes.ReadOnly)) '読み取り属性をクリア
        End If
        ' Extension is a shared variable set from the last three characters, upper-cased. In every
        ' branch Out330 writes the contents while file number 6 is open.
        Extension = UCase(Right(LensDataFile, 3))
        If Extension = "MOS" Then
            FileOpen(6, LensDataFile, OpenMode.Output)
            Out330()
            FileClose(6)
        ElseIf Extension = "TXT" Then 'Saved Lens Table
            FileOpen(6, LensDataFile, OpenMode.Output)
            Out330()
            FileClose(6)
        Else
            FileOpen(6, LensDataFile, OpenMode.Output)
            Out330()
            FileClose(6)
        End If
        Exit Sub
ERR_Renamed:
        ' Error 75 is reported as an invalid path name, alongside the not-found cases 53 and 76.
        FileClose(6)
        If Err.Number = 53 Then
            MsgBox("ファイルが見つかりません。(WriteLensFile)", , AppName)
        ElseIf Err.Number = 75 Then
            MsgBox("パス名が無効です。(WriteLensFile)", , AppName)
        ElseIf Err.Number = 76 Then
            MsgBox("パスが見つかりません。(WriteLensFile)", , AppName)
        Else
            MsgBox("予期しないエラーが発生しました(WriteLensFile) #" & CStr(Err.Number), , AppName)
        End If
        Exit Sub
    End Sub
    Public Function CheckDoubleValue(ByRef tempNOBS As Integer) As Object
        Dim testX1, testX2 As Double
        Dim Mssg As String
        Dim i, j As Short

        CheckDoubleValue = 0

        ' Compares every pair (i, j) with j > i using exact Double equality. Points (0,1), (2,3),
        ' (0,1) are rejected at i = 1, j = 3, and only that first duplicate is reported.
        For i = 1 To tempNOBS - 1
            testX1 = Xdata(i)
            testX2 = Xdatb(i)

            For j = i + 1 To tempNOBS
                If testX1 = Xdata(j) And testX2 = Xdatb(j) Then
                    Mssg = "同じ位置座標のデータが重複してあります。" & vbCrLf
                    Mssg = Mssg + "    座標(" + CStr(testX1) + ", " + CStr(testX2) + ")"
                    MsgBox(Mssg)
                    Return 999
                End If
            Next j
        Next i
    End Function


End Module
