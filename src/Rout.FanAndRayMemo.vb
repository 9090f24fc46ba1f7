' Builds and shows two text reports for a lens design on the DrawP picture surface: a ray fan
' listing and a single-ray trace table. FanOut clears and sizes DrawP, has FanClip fill its text,
' and draws that text. RayMemoClip turns shared trace results (ChiefRayClip, DataMemory, IERRAY,
' OPDval) into a fixed-width table, one row per surface. RayMemoOut calls RayMemoClip with a flag
' of 1 to get the text only and then draws it. Called with flag 0, RayMemoClip instead copies the
' text to the clipboard and then calls RayMemoOut, so the flag keeps the two from calling each
' other without end.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices

Partial Friend Class Rout
    Inherits System.Windows.Forms.Form

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　module name　：　FANOUT_Analysis
    '
    '　Function     ：　ファン光線の計算を行う。
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub FanOut()
        Dim i As Short
        Dim iou As Short
        Dim TMoji As String

        Dim iFanError As Short

        Dim FRow, FanPitch As Double '数値ヘッダー位置算出に必要な変数
        Dim FfontWidth, FfontHeight As Single '文字位置とサイズを取得する変数
        Dim FX, FY As Single

        Dim D1 As String

        Dim g As Graphics : g = AutoRedraw(DrawP)                 '描画先設定
        Dim f As Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim b As New SolidBrush(Color.Black)
        Dim Sa As New SizeF

        On Error GoTo ERR_Renamed
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        g.Clear(Color.White)

        'フォーム・キャプションの設定。
        If Language = "ENG" Then Me.Text = "Ray Fan Analysis"
        If Language <> "ENG" Then Me.Text = "指定物点に対する光線収差"

        'ファイル出力ボタンの止め。
        MnuGraph.Visible = False

        ' The header block is measured here only to size the layout; the text that is drawn comes
        ' back from FanClip.
        TMoji = vbCrLf & LensHeadder & vbCrLf

        Sa = g.MeasureString(TMoji, f)           '文字の大きさを取得
        FfontWidth = Sa.Width : FfontHeight = Sa.Height　 'フォントの幅取得

        ''関数のタイトル位置表示
        FX = 0
        ' The measured height is of the whole header block, not of one line, so all offsets scale
        ' with the header's line count.
        FY = FfontHeight * 1.1 * 2

        '改行のための位置表示用
        FRow = FY + FfontHeight * 1.1

        ' With block height h, FRow is 3.3h and the pitch is 3.3h × (Nwave + 1) × 21; for h = 20
        ' and Nwave = 3 that gives 66 × 4 × 21 = 5544.
        FanPitch = FRow * (Nwave + 1) * 21

        ' DrawP only ever grows here, so a taller earlier layout is kept.
        If FanPitch >= DrawP.Height Then DrawP.Height = FanPitch
        iFanError = 0
        iou = 0

        'ファン光線関数
        Call FanClip(TMoji, 1)

        ' Text is inset from the top-left corner by half the measured block height.
        FX = FfontHeight * 0.5 : FY = FfontHeight * 0.5

        ' Whatever TMoji holds after FanClip returns, since it is passed ByRef, is what gets
        ' drawn.
        g.DrawString(TMoji, f, Brushes.Black, FX, FY)

        If iou <> 0 Then
            If Language = "ENG" Then Me.Text = "Unexpected Errors--iFanError" & CStr(iou)
            If Language <> "ENG" Then i = "予期しないエラーが発生しました--" & "iFanError" & CStr(iou)
            MsgBox(i, MsgBoxStyle.OkOnly, AppName)
        End If

        Cursor.Current = System.Windows.Forms.Cursors.Default
        f.Dispose() : b.Dispose() : g.Dispose()
        Exit Sub

ERR_Renamed:

        Cursor.Current = System.Windows.Forms.Cursors.Default

' Any error lands here; file number 9 is closed in case a result file was left open.
beforeCloseFileFrDT:
        '計算結果ファイルが開いていた場合クローズを行う。
        FileClose(9)

        If Language = "ENG" Then
            ' Runtime error 76 is the Visual Basic "Path not found" error; every other error gets
            ' the generic message.
            If Err.Number = 76 Then
                MsgBox("FilePath not found.--Rout-FanOut" & vbCrLf & _
                    D1, MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("Unexpected error occurred.--" & "Rout-FanOut", _
                    MsgBoxStyle.OkOnly, AppName)
            End If
        Else
            If Err.Number = 76 Then
                MsgBox("パスが見つかりません。--Rout-FanOut" & vbCrLf & _
                    D1, MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("予期しないエラーが発生しました--Rout-FanOut",
                    MsgBoxStyle.OkOnly, AppName)
            End If
        End If
        ' The font, brush and Graphics are disposed on this error path as well as on the normal
        ' one.
        f.Dispose() : b.Dispose() : g.Dispose()

    End Sub

    Private Sub iFanOut(ByRef iFanField As Object, ByRef iFanError As Object)

    End Sub
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　module name　：　RayMemoClip
    '
    '　Function     ：　光線追跡結果作成
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub RayMemoClip(ByRef TMoji As String, ByRef WindowOutFlag As Integer)
        ' T1 accumulates the whole report, which is returned through TMoji; iError and S1 come
        ' from IERRAY and decide where the surface table stops.
        Dim T1, iY, iX As String
        Dim a As Double

        Dim iError As Short
        Dim SR, SD As String
        Dim S1, j, Js, Ks As Short

        Dim ErMsg As String = ""

        On Error GoTo ERR_Renamed
        T1 = LensHeadder & vbCrLf & vbCrLf
        ' The chief-ray summary follows the lens header and a blank line.
        SR = ChiefRayClip()

        T1 = T1 & SR & vbCrLf
        T1 = T1 & vbCrLf

        '開口比率の光入射位置座標出力(Y, X)
        'Y座標
        a = RayRefYV
        ' Values are shown fixed with six decimals unless 0 < |a| < 0.00001 or |a| ≥ 100000, which
        ' switch to scientific notation; 0.000003 prints as 3.000E-06 and 12.3456789 as 12.345679.
        If a = 0 Then
            iY = VB6.Format(a, "0.000000")
        Else
            If Math.Abs(a) >= 100000 Or Math.Abs(a) < 0.00001 Then iY = VB6.Format(a, "0.000E+00") Else iY = VB6.Format(a, "0.000000")
        End If

        'X座標
        a = RayRefXV
        If a = 0 Then
            iX = VB6.Format(a, "0.000000")
        Else
            If Math.Abs(a) >= 100000 Or Math.Abs(a) < 0.00001 Then iX = VB6.Format(a, "0.000E+00") Else iX = VB6.Format(a, "0.000000")
        End If

        If Language = "ENG" Then
            T1 = T1 & "Frac. Incident Coord.(Y,X)=(" & iY & "," & iX & ")" & _
                 "  Wave=" & CStr(WaveLen(WaveNbrV)) & "micron" & vbCrLf

            SR = "  *OPL is Optical Path Length measured from the current surface to the next surface." & vbCrLf
            SR = SR & "    The value for surface 0 is measured from the Sphere, having its center" & vbCrLf
            SR = SR & "    on the object point and passing through the point where the chief ray " & vbCrLf
            SR = SR & "    intersects the 1st surface." & vbCrLf
            SR = SR & "    The value for image surface is the summation of OPLs."
            T1 = T1 & SR & vbCrLf

            SR = " **Direction cosine L, K, M is the direction cosine for Y-axis, X-axis, Z-axis respectively."
            T1 = T1 & SR & vbCrLf & vbCrLf

        Else
            ' The Japanese text gives the wavelength unit as m^-6, where the English text says
            ' micron.
            T1 = T1 & "開口比率入射座標(Y, X)=(" & iY & "," & iX & ")" & _
                 "  波長 = " & CStr(WaveLen(WaveNbrV)) & "m^-6" & vbCrLf

            SR = "  *光路長は、該当面から次の面までの光路長。" & vbCrLf
            SR = SR & "    但し、第0面の値は、物点に中心を置き主光線と第１面の交点を通る球面から測られます。" & vbCrLf
            SR = SR & "    また、像面の値は、像面までの合計値です。"
            T1 = T1 & SR & vbCrLf

            SR = " **方向余弦L,K,Mは、それぞれY軸、X軸、Z軸に対する方向余弦です。"
            T1 = T1 & SR & vbCrLf & vbCrLf
        End If

        'xy matrix of Ray incident coordinate
        a = RayPupilY
        ' RayPupilY and RayPupilX are formatted the same way as the fractional coordinates, but iY
        ' and iX are not written into the report afterwards.
        If a = 0 Then
            iY = VB6.Format(a, "0.000000")
        Else
            If Math.Abs(a) >= 100000 Or Math.Abs(a) < 0.00001 Then iY = VB6.Format(a, "0.000E+00") Else iY = VB6.Format(a, "0.000000")
        End If

        a = RayPupilX
        If a = 0 Then
            iX = VB6.Format(a, "0.000000")
        Else
            If Math.Abs(a) >= 100000 Or Math.Abs(a) < 0.00001 Then iX = VB6.Format(a, "0.000E+00") Else iX = VB6.Format(a, "0.000000")
        End If
        ' Each heading is 14 characters wide, matching the 14-character data fields, after a
        ' 6-character surface-number column.
        T1 = T1 & "   No."
        If Language = "ENG" Then
            T1 = T1 & "  Coordinate Y"
            T1 = T1 & "  Coordinate X"
            T1 = T1 & "  Coordinate Z"
            T1 = T1 & "  YZ Ang (deg)"
            T1 = T1 & "  XZ Ang (deg)"
            T1 = T1 & "        OPL   "
            T1 = T1 & "  Incident Ang"
            T1 = T1 & "   Refract Ang"
            T1 = T1 & "  √(X^2＋Y^2)"
            T1 = T1 & "        L     "
            T1 = T1 & "        K     "
            T1 = T1 & "        M     "
        Else
            T1 = T1 & "     光線座標Y"
            T1 = T1 & "     光線座標X"
            T1 = T1 & "     光線座標Z"
            T1 = T1 & "    YZ傾角(度)"
            T1 = T1 & "    XZ傾角(度)"
            T1 = T1 & "        光路長"
            T1 = T1 & "    入射角(度)"
            T1 = T1 & "    屈折角(度)"
            T1 = T1 & "  √(X^2＋Y^2)"
            T1 = T1 & "     方向余弦L"
            T1 = T1 & "     方向余弦K"
            T1 = T1 & "     方向余弦M "
        End If
        T1 = T1 & vbCrLf

        ' IERRAY(1) holds the trace error code and IERRAY(2) holds the last surface reached.
        iError = IERRAY(1)
        S1 = IERRAY(2)
        For j = 0 To S1
            SR = VB6.Format(j, "####0")
            ' A "@" format on a string right-aligns it in a field of that many characters, so
            ' surface 3 becomes five spaces and "3".
            SR = VB6.Format(SR, "@@@@@@")
            T1 = T1 & SR
            ' Only the last reached row, and only when it falls short of the final surface Msurf,
            ' prints the error text instead of data; with S1 = 3 and Msurf = 5, rows 0–2 are
            ' numeric and row 3 carries the message.
            If j = S1 And j < Msurf Then
                If Language = "ENG" Then
                    ' A code not listed here leaves ErMsg empty, so the row shows just its number.
                    If iError = 1 Then ErMsg = " Ray does not intersect the surface"
                    If iError = 2 Then ErMsg = " Not found the intersection with asphric surface "
                    If iError = 4 Then ErMsg = " Total Reflection ocurred at refractive surface "
                    If iError = 6 Then ErMsg = " Ray intersects out of the clear aperture at surface "
                    If iError = 7 Then ErMsg = " Ray intersects into the obstruction area at surface "
                    If iError = 10 Then ErMsg = " Chief Ray not found for telecentric incident ray. "
                Else
                    If iError = 1 Then ErMsg = " 光線が面と交わりません"
                    If iError = 2 Then ErMsg = " 非球面との交点が見つかりません"
                    If iError = 4 Then ErMsg = " 屈折面で全反射しました"
                    If iError = 6 Then ErMsg = " 有効径の外に入射しました"
                    If iError = 7 Then ErMsg = " 遮蔽の中に入射しました"
                    If iError = 10 Then ErMsg = " 入射光のテレセントリック指定時、有効径考慮した開口中心光線が見つかりません"
                End If
                T1 = T1 & ErMsg
            Else
                ' Twelve DataMemory columns per surface, in the same order as the headings above.
                Js = 12
                For Ks = 1 To Js
                    a = DataMemory(j, Ks)
                    If a = 0 Then
                        SR = VB6.Format(a, "0.000000")
                    Else
                        ' The table uses slightly different cut-offs from the header values: it
                        ' goes scientific from |a| ≥ 99999.99999, and at exactly 0.00001.
                        If Math.Abs(a) >= 99999.99999 Or Math.Abs(a) <= 0.00001 Then
                            SR = VB6.Format(a, "0.000E+00")
                        Else
                            SR = VB6.Format(a, "0.000000")
                        End If
                    End If
                    SR = VB6.Format(SR, "@@@@@@@@@@@@@@")
                    ' Only the twelfth field ends the line, so each surface occupies exactly one
                    ' text row.
                    If Ks = Js Then T1 = T1 & SR & vbCrLf
                    If Ks < Js Then T1 = T1 & SR
                Next Ks
            End If
        Next j
        ' In the normal display the reversed-image warning gets its own line; in develop or
        ' chief-OPD mode it is instead folded into the OPD line below.
        If DevelopMode = 0 And DispChiefOpd = 0 Then
            If ImageDirectionCheck > 0 Then
                If Language = "ENG" Then
                    SR = "(!Note!）Ray intersects the image surface in oposite direction."
                    SR = "               " & SR
                Else
                    SR = "(!注意!）光線が像面に裏側から入射します。"
                    SR = "               " & SR
                End If
                T1 = T1 & SR & vbCrLf
                ' Resetting the flag means the warning is printed once per trace that set it.
                ImageDirectionCheck = 0
            End If
        End If

        'デベロップモードなのかノーマルなのか
        If DevelopMode = 1 Or DispChiefOpd = 1 Then
            'OPD情報の読み込み
            If iError = 0 Then

                ' The OPD value is only shown when the trace finished without error.
                a = OPDval
                If a = 0 Then
                    SR = VB6.Format(a, "0.000000")
                Else
                    If Math.Abs(a) >= 99999.99999 Or Math.Abs(a) <= 0.00001 Then
                        SR = VB6.Format(a, "0.000E+00")
                    Else
                        SR = VB6.Format(a, "0.000000")
                    End If
                End If
                SR = VB6.Format(SR, "@@@@@@@@@@@@@")
                ' A nonzero ImageOpdError means the reference sphere lies inside the caustic, and
                ' the message below replaces the OPD value.
                If ImageOpdError = 0 Then
                    If Language = "ENG" Then
                        SR = "        (OPD):" & SR
                    Else
                        SR = "波面収差(OPD):" & SR
                    End If
                    ' The spaces keep the OPD value at the same column whether or not the warning
                    ' text is in front of it.
                    If ImageDirectionCheck > 0 Then
                        If Language = "ENG" Then
                            SR = "         (!Note!) Ray intersects the image surface in oposite direction." & SR
                            SR = "       " & SR
                        Else
                            SR = "         (!注意!) 光線が像面に裏側から入射します。      " & SR
                            SR = "       " & SR
                        End If
                        ImageDirectionCheck = 0
                    Else
                        SR = "                                                        " & SR
                        SR = "       " & SR
                    End If
                    T1 = T1 & SR

                    If WaveLen(WaveNbrV) = 0 Then
                        If Language = "ENG" Then
                            MsgBox("Wavelength is 0.0 .", MsgBoxStyle.OkOnly, AppName)
                        Else
                            MsgBox("波長が 0.0μです", MsgBoxStyle.OkOnly, AppName)
                        End If
                        a = 0
                    Else
                        ' OPD is turned into waves: for OPDval = 0.00055 and a wavelength of 0.55,
                        ' 0.00055 × 1000 / 0.55 = 1, printed as 1.0000λ.
                        a = OPDval * 1000 / WaveLen(WaveNbrV)
                    End If

                    ' A zero wavelength has already been reported, and the value is then shown as
                    ' 0.0000λ rather than dividing by zero.
                    If a = 0 Then
                        SR = VB6.Format(a, "######0.0000")
                    Else
                        If Math.Abs(a) >= 99999.99999 Or Math.Abs(a) <= 0.00001 Then
                            SR = VB6.Format(a, "0.000E+00")
                        Else
                            SR = VB6.Format(a, "######0.0000")
                        End If
                    End If
                    T1 = T1 & "(" & SR & "λ)"
                    T1 = T1 & vbCrLf

                Else
                    ' Reached when ImageOpdError is nonzero.
                    If Language = "ENG" Then
                        SR = "OPD： Reference Sphere is inside caustic."
                    Else
                        SR = "波面収差（OPD）： 像側参照球面が火線の中にあります。"
                    End If
                    T1 = T1 & SR & vbCrLf
                End If
            End If
        End If

        ' The caller's string is replaced with the finished report on both the display and the
        ' clipboard paths.
        TMoji = T1


        ' Flag 0 is the clipboard path; RayMemoOut passes 1, which stops RayMemoOut and
        ' RayMemoClip from calling each other over and over.
        If WindowOutFlag = 0 Then
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(T1)
            Cursor.Current = System.Windows.Forms.Cursors.Default
            If Language = "ENG" Then
                Dim T2 As String = "Copied to clipboard." & vbCrLf
                MsgBox(T2, MsgBoxStyle.OkOnly, AppName)
            Else
                Dim T2 As String = "クリップボードに表示内容をコピーしました。" & vbCrLf
                MsgBox(T2, MsgBoxStyle.OkOnly, AppName)
            End If
            ' After the copy, the same report is also drawn on the form.
            RayMemoOut()
        End If
        Exit Sub

ERR_Renamed:
        Cursor.Current = System.Windows.Forms.Cursors.Default

beforeCloseFileRyMO:
        '計算結果ファイルが開いていた場合クローズを行う。
        FileClose(9)

        ' SD is never assigned, so the path line of this message is empty.
        If Err.Number = 76 Then
            If Language = "ENG" Then
                MsgBox("File path not found.--Rout-RayMemoClip" & vbCrLf & _
                        SD, MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("パスが見つかりません。--Rout-RayMemoClip" & vbCrLf & _
                    SD, MsgBoxStyle.OkOnly, AppName)
            End If
        Else
            If Language = "ENG" Then
                MsgBox("Unexpected error.--Rout-RayMemoClip", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("予期しないエラーが発生しました--Rout-RayMemoClip", MsgBoxStyle.OkOnly, AppName)
            End If
        End If
    End Sub
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '　module name　：　RayMemoOut
    '
    '　Function     ：　光線追跡結果作成_表示
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub RayMemoOut()
        ' Resets DrawP to a fixed 2000 × 3000 area, grows it to fit the surface count, then draws
        ' the report that RayMemoClip returns.
        Dim ErMsg As String = ""

        Dim RayMemoPitch As Double '数値ヘッダー位置算出に必要な変数
        Dim RayMemoWidth, RayMemoHeight As Single '文字位置とサイズを取得する変数
        Dim iy, RayMemoX, RayMemoY As Single

        Dim D1, SR As String

        Dim g As Graphics : g = AutoRedraw(DrawP)                 '描画先設定
        Dim f As Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim b As New SolidBrush(Color.Black)
        Dim Sa As New SizeF

        On Error GoTo ERR_Renamed

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'オートリドローをセットすると同時にDrawPの位置と大きさの設定
        DrawP.Top = 0
        ' Starting from a fixed size each time means a tall earlier report does not leave DrawP
        ' oversized.
        DrawP.Left = 0
        DrawP.Width = 2000
        DrawP.Height = 3000

        g.Clear(Color.White)

        'フォーム・キャプションの設定。
        If Language = "ENG" Then Me.Text = "Raytrace Result"
        If Language <> "ENG" Then Me.Text = "光線追跡結果"

        ' D1 is measured now for layout and then overwritten by RayMemoClip with the full report.
        D1 = vbCrLf & LensHeadder & vbCrLf

        Sa = g.MeasureString(D1, f) '文字の大きさを取得
        RayMemoWidth = Sa.Width : RayMemoHeight = Sa.Height　 'フォントの幅取得

        'タイトル位置表示、改行のための位置表示用
        RayMemoX = RayMemoHeight * 0.5 : RayMemoY = RayMemoHeight * 0.5
        ' With block height h, iy is 5.5h and the pitch is 11h × Msurf; for h = 40 and Msurf = 10
        ' that is 4400, which exceeds 3000 and so becomes the new height.
        iy = RayMemoY + RayMemoHeight * 5

        '面番号毎の改行のための位置表示用
        RayMemoPitch = iy * Msurf * 2

        If RayMemoPitch >= DrawP.Height Then DrawP.Height = RayMemoPitch

        ' Flag 1 returns the text only, without a clipboard copy or a further call back into this
        ' method.
        RayMemoClip(D1, 1)
        g.DrawString(D1, f, Brushes.Black, RayMemoX, RayMemoY)
        f.Dispose() : b.Dispose() : g.Dispose()

        Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Sub

ERR_Renamed:
        Cursor.Current = System.Windows.Forms.Cursors.Default

        '計算結果ファイルが開いていた場合クローズを行う。
        FileClose(9)

        ' Runtime error 76 is "Path not found"; SR is never assigned in this method, so the second
        ' line of the message is empty.
        If Err.Number = 76 Then ''File not found.パスが見つかりません
            If Language = "ENG" Then
                MsgBox("Folder path not found.--Rout-RayMemoOut" & vbCrLf & SR, _
                    MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("パスが見つかりません。--Rout-RayMemoOut" & vbCrLf & SR, _
                    MsgBoxStyle.OkOnly, AppName)
            End If
        Else
            If Language = "ENG" Then
                MsgBox("Unexpected error.--Rout-RayMemoOut", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("予期しないエラーが発生しました--Rout-RayMemoOut", MsgBoxStyle.OkOnly, AppName)
            End If
        End If
        ' The drawing objects are disposed here too, because the normal path exits before reaching
        ' this point.
        f.Dispose() : b.Dispose() : g.Dispose()
    End Sub

End Class
