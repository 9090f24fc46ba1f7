' Filters and commits keyboard input for the Lens data grid of the MIVIRO form. Lens_KeyPress
' first refuses keys in locked columns and rows. For ordinary keys it builds the cell text itself
' under per-column character rules. When Return arrives while TempText holds the pre-edit text, it
' reformats the cell, writes the value into the DEFINI surface arrays, clears pick-up and solve
' entries, calls ConfirmE and moves the current cell according to Houkou. Lens_Leave records the
' grid's current cell in LDrow and LDcol, and the resize handler keeps the grid filling the form
' below a fixed top band.
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class MIVIRO

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Column layout as the branches use it: 0 is radius, 2 is thickness, 4 is glass name, 6 to
    ''' 5+Nwave hold one refractive index per wavelength, and 5+Nwave+1 is aperture radius. Columns
    ''' 1, 3 and 5 and the two columns after the aperture never accept keys. Row 0, the object
    ''' surface, accepts only column 2. Row Msurf accepts only column 2 and the aperture column.
    ''' </summary>
    Private Sub Lens_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Lens.KeyPress
        '★ 入力された文字の判定のルーチン
        Dim TempStr As String 'コンボボックスのカレントメンバ 
        Dim TempNum As Double 'データグリッドの数値
        Dim CilndricalCvlndifference As Double

        Dim jth, K3 As Short 'ループカウンタ
        Dim CurrProg, nn As Short
        Dim MsgOut As String
        Dim Cancel As Short
        Dim cj As Short

        ' KeyChar is converted to a one-character String, so every range test below compares
        ' one-character strings.
        Dim InputText As String = e.KeyChar 'これが今打たれた1文字
        ' Keys.Back, Keys.Return and Keys.Escape have the same values as the backspace,
        ' carriage-return and escape characters, so Chr of each matches the KeyChar those keys
        ' produce.
        Dim KeyBS As String = Chr(Keys.Back) 'バックスペースの文字コード
        Dim KeyRet As String = Chr(Keys.Return) 'リターンの文字コード
        Dim KeyEsc As String = Chr(Keys.Escape)

        Dim MinusSign As String = "-"
        Dim PointSign As String = "."

        ' TempRow and TempCol are not declared here; they keep naming the edited cell for the
        ' whole handler, even after CurrentCell is moved elsewhere, as in the AIR loop.
        TempRow = Lens.CurrentCell.RowIndex
        TempCol = Lens.CurrentCell.ColumnIndex

        '★ 入力欄の種類
        ' 1) 文字入力欄( Type of column = TextBox ) = 項目 ＞ 硝材記号
        ' 2) 数値入力欄 = 曲率半径, 面間隔, 屈折率, 有効半径
        ' 3) コンボ項目欄 ( Type of column = ComboBox ) は打鍵を受け付けない
        ' 符号は数値の先頭と指数部に入力可能

        ' 3次光学系特異点データ定数入力可記入欄の統制（Terminate Control) ------------------------- ＝＝＝＝＞

        If TempCol = 1 Or TempCol = 3 Or TempCol = 5 Then
            '★ 選択項目欄で　入力不可の制約
            '   係数入力形式選択項目欄での　Keypress の　制御
            e.Handled = True

            ' 3次光学系特異点データ定数入力可記入欄 ------------------------- ＝＝＝＝＞
        ElseIf 6 <= TempCol And TempCol <= 5 + DEFINI.Nwave And ComAnalysis.PickCoef(TempRow, 3) <> 0 Then
            ' Pick Up is indicated. 指定があれば、打鍵を無視する
            MsgOut = "屈折率のピックアップ指定が有効です。"
            MsgOut = MsgOut & vbCrLf & "入力できません。"
            MsgOut = MsgOut & vbCrLf & "屈折率ピックアップの指定は、硝材名の"
            MsgOut = MsgOut & "直接再入力によって取消すことができます"
            ' While an index pick-up is set for the row (PickCoef(row,3) nonzero), every key in
            ' the index columns is refused with this message; typing a glass name clears that
            ' pick-up.
            MsgBox(MsgOut, MsgBoxStyle.OkOnly, DEFINI.AppName)
            e.Handled = True

            '   Ndata出力　各列を保護 ------------------------- ＝＝＝＞
            ' データ列(最終列）犠牲列　
        ElseIf Lens.CurrentCell.ColumnIndex = 5 + DEFINI.Nwave + 2 Then
            ' Nothing can be entered
            e.Handled = True

        ElseIf Lens.CurrentCell.ColumnIndex = 5 + DEFINI.Nwave + 3 Then
            ' Nothing can be entered
            e.Handled = True

        ElseIf TempRow = 0 And TempCol <> 2 Then
            ' Nothing can be entered
            e.Handled = True

        ElseIf TempRow = 0 And TempCol = 2 And InputText = "-" _
            And Lens(TempCol, TempRow).Value <> "" And TempText = "" Then
            ' With a non-empty object distance and no edit in progress (TempText empty), a minus
            ' key is swallowed here; other keys on that cell go on to the general rules.
            e.Handled = True '物面
        Else

            ' On the image surface the aperture column and column 2 both pass this test, and every
            ' other column is refused.
            If TempRow = DEFINI.Msurf And TempCol = 5 + DEFINI.Nwave + 1 Then
                ' 像面の有効半径の設定可
            ElseIf TempRow = DEFINI.Msurf And TempCol <> 2 Then
                ' 像面のｄは数値の入力を認めない

                e.Handled = True
                ' Leaving here skips both the Return commit and the character filter.
                Exit Sub
            End If

            ' Return commits only while TempText is non-empty; otherwise the handler exits without
            ' setting Handled and leaves the key to the grid.
            If InputText = KeyRet Then 'リターンキーの入力を遮断する
                If TempText = "" Then Exit Sub
                e.Handled = True
                ' SavedText keeps the pre-edit text so that a rejected aperture can be restored
                ' after TempText is cleared on the next line.
                Dim SavedText As String = TempText
                TempText = ""
                ' The glass-name column and the two locked columns are not reformatted, since Val
                ' would turn a glass name into a number.
                If TempCol = 4 Then
                ElseIf TempCol = 5 + DEFINI.Nwave + 2 Then 'モノによる、 Option ⑥
                ElseIf TempCol = 5 + DEFINI.Nwave + 3 Then 'モノによる、 Option ⑥
                Else
                    ' Both KetaFlag branches reformat the cell through LenDot6format in the same
                    ' way.
                    If DEFINI.KetaFlag = 1 Then '小数点以下+6桁の表示
                        TempNum = Val(Lens.CurrentCell.Value)
                        Lens.CurrentCell.Value = DEFINI.LenDot6format(TempNum)
                    Else
                        TempNum = Val(Lens.CurrentCell.Value)
                        Lens.CurrentCell.Value = DEFINI.LenDot6format(TempNum)
                    End If
                End If
                'KeyRetの場合には、トランケートした cell の値を補完する
                'かつ 次の行の入力可セルへカーソルを移す

                '   Ndata出力 ------------------------ ＝＝＝＞
                If DEFINI.LensOrAsp = 1 Then 'Lensの場合...

                    ' Curvature cv is the reciprocal of the radius only when 1e-6 <= |Rd| < 1e6;
                    ' otherwise cv stays 0. For example, Rd 50 gives cv 0.02, while Rd 0 or 2e6
                    ' gives cv 0.
                    If TempCol = 0 Then  'Rd（Ndata(0,i) 曲率半径のデータ）
                        TempNum = Val(Lens.CurrentCell.Value) '曲率半径の小数6位以下数値
                        DEFINI.Rd(TempRow) = TempNum
                        DEFINI.cv(TempRow) = 0
                        If Math.Abs(TempNum) >= 1.0E-06 And Math.Abs(TempNum) < 1.0E+06 Then
                            DEFINI.cv(TempRow) = 1.0 / TempNum
                        End If
                        Lens.CurrentCell.Value = DEFINI.LenDot6format(TempNum)

                        ' A typed radius cancels its pick-up and solve entries, and all four are
                        ' zeroed together.
                        PickCoef(TempRow, 1) = 0 '　非ピックアップの設定
                        PickRefSurf(TempRow, 1) = 0
                        iSolvCv(TempRow) = 0 'Reset to Var kind
                        CvSolV(TempRow) = 0

                        ' If [TempCol + 1] is being set to "V", then it should set aside.
                        If Lens.Item(TempCol + 1, TempRow).Value = "V" Then
                        Else
                            ' The flag column right of the value is blanked unless it holds "V",
                            ' which is kept.
                            Lens.Item(TempCol + 1, TempRow).Value = " "
                        End If

                    ElseIf TempCol = 2 Then 'Ndata(2,i) 面間隔ｄのデータ
                        Dim thworkData As Double
                        ' thworkData keeps the thickness from before this edit, so the object-row
                        ' branch can tell whether the object was at infinity before the change.
                        thworkData = DEFINI.Th(TempRow)
                        If TempRow = 0 Then ' to zero 
                            TempNum = Val(Lens.CurrentCell.Value)
                            ' The object distance is never left at zero: any value within 1e-6 of
                            ' zero becomes 1e-6, so 0 or -5e-7 is stored as 1e-6.
                            If Math.Abs(TempNum) <= 1.0E-06 Then TempNum = 1.0E-06
                            Lens.CurrentCell.Value = DEFINI.LenDot6format(TempNum)
                        Else
                            TempNum = Val(Lens.CurrentCell.Value)
                            ' Other thicknesses are clamped to ±ThMax with a message; a typed
                            ' value of -2*ThMax is stored as -ThMax.
                            If Math.Abs(TempNum) > ThMax Then

                                '↓ Thickness の値が大き過ぎる場合
                                'Thickness の最大値  ±ThMaxStr 

                                If TempNum > 0 Then TempNum = ThMax
                                If TempNum < 0 Then TempNum = -1.0 * ThMax
                                MsgOut = "ここに 絶対値が " & ThMaxStr & "超の値は入力できません"
                                MsgOut = MsgOut & vbCrLf & ThMaxStr & " または -" & ThMaxStr & " に置き換えます"
                                MsgBox(MsgOut)
                                Lens.CurrentCell.Value = DEFINI.LenDot6format(TempNum)
                            End If
                        End If
                        ' Th is read back from the cell, so it holds the clamped and reformatted
                        ' value.
                        DEFINI.Th(TempRow) = Val(Lens.CurrentCell.Value)
                        TempNum = Val(Lens.CurrentCell.Value) 'Input Text
                        Lens.CurrentCell.Value = DEFINI.LenDot6format(TempNum) 'Lens Out
                        Dim KDIdx As Short = TempRow
                        If KDIdx = 0 Then '物面
                            ' An object distance of at least FinInf in magnitude counts as
                            ' infinite. That branch sets SysFieldSpec to 1, and the finite branch
                            ' sets it to 2, before FieldSetIni runs.
                            If Math.Abs(DEFINI.Th(KDIdx)) >= FinInf Then ' Infinity?
                                IncidentTelecen = 0 'Infinity incident
                                cj = 0 '物体が無限遠
                                If Math.Abs(thworkData) >= FinInf Then
                                Else
                                    ' Switching from finite to infinite turns the old object
                                    ' height SCY0 at distance SysObj into a field angle in
                                    ' degrees. SysObj is not updated in this branch, so it still
                                    ' holds the previous finite distance; SCY0 17.63 with SysObj
                                    ' -100 gives FANG of about 10.
                                    FANG = -Math.Atan(SCY0 / SysObj) * 180 / Pi
                                End If
                                'SysObjを改変してはならない。SCY0を不変にすること。
                                SysFieldSpec = 1
                                FieldSetIni()
                            Else '物体が有限遠
                                ' A finite object sets SysObj to the new distance. Coming from
                                ' infinity, the stored angle is turned back into an object height:
                                ' FANG 10 with SysObj -100 gives SCY0 = 100*tan 10° ≈ 17.63, the
                                ' inverse of the conversion above. Between two finite distances
                                ' SCY0 is left unchanged.
                                SysObj = DEFINI.Th(0)
                                If Math.Abs(thworkData) >= FinInf Then
                                    SCY0 = -SysObj * Math.Tan(FANG * Pi / 180)
                                Else
                                End If
                                SysFieldSpec = 2 '物体面へは指定の更新が伴う
                                FieldSetIni()
                            End If

                        End If 'KDIdx = 0
                        ' As with the radius, a typed thickness zeroes its pick-up and solve
                        ' entries.
                        PickCoef(TempRow, 2) = 0 '　非ピックアップの設定
                        PickRefSurf(TempRow, 2) = 0
                        iSolvTh(TempRow) = 0 'Reset to Var kind
                        ThSolV(TempRow) = 0

                        ' If [TempCol + 1] is being set to "V", then it should set aside.
                        If Lens.Item(TempCol + 1, TempRow).Value = "V" Then
                        Else
                            Lens.Item(TempCol + 1, TempRow).Value = " "
                        End If

                    ElseIf TempCol = 4 Then '硝材名
                        '4 硝材名 =  Combo box -------------------------- ＝＝＝＞

                        WorkName = DEFINI.GLname(TempRow) '旧硝名Store
                        ' Glass names are stored in upper case, as the keystroke filter also
                        ' upper-cases letters; WorkName keeps the old name for the revert below.
                        TempStr = UCase(Lens(TempCol, TempRow).Value) 'TempStr に 新規入力文字列がストアされる

                        DEFINI.GLname(TempRow) = TempStr
                        Lens(TempCol, TempRow).Value = TempStr

                        ' Typing a name cancels an index pick-up and unlocks every wavelength's
                        ' index cell, because an active pick-up refuses keys in those columns.
                        PickCoef(TempRow, 3) = 0  '非ピックアップの設定
                        PickRefSurf(TempRow, 3) = 0 ' Need surface no_.
                        For kw As Integer = 1 To DEFINI.Nwave '三次係数の入力可
                            Lens(5 + kw, TempRow).ReadOnly = False
                        Next kw

                        ' If [TempCol + 1] is being set to "V", then it should set aside.
                        If Lens.Item(TempCol + 1, TempRow).Value = "V" Then
                        Else
                            Lens.Item(TempCol + 1, TempRow).Value = " "
                        End If

                        ' AIR sets every index to 1.0 while the grid is hidden. This loop also
                        ' moves CurrentCell across the index cells; the ConfirmE branch later sets
                        ' it back to the name cell.
                        If TempStr = "AIR" Then
                            Lens.Visible = False
                            For jth = 1 To DEFINI.Nwave
                                DEFINI.Rn(TempRow, jth) = 1.0
                                Lens.CurrentCell = Lens.Item(TempCol + 1 + jth, TempRow)
                                Lens.CurrentCell.Value = VB6.Format("1.000000", "@@@@@@@@@@@@@")
                            Next jth
                            Lens.Visible = True
                        ElseIf TempStr = "REFL" Then
                            Lens.Visible = False
                            For jth = 1 To DEFINI.Nwave
                                ' REFL stores the negated indices of the previous surface, so 1.5
                                ' above gives -1.5. TempRow is at least 1 here because row 0
                                ' accepts only column 2.
                                TempNum = -DEFINI.Rn(TempRow - 1, jth)
                                DEFINI.Rn(TempRow, jth) = TempNum
                                Lens.Item(TempCol + 1 + jth, TempRow).Value = DEFINI.LenDot6format(TempNum)
                            Next jth
                            Lens.Visible = True

                        ElseIf Mid(TempStr, 1, 1) = "_" Then  ' 1st letter is UnderScore
                            ' A name starting with an underscore is kept in UserGlassName, and
                            ' UserRnInput is shown modally, so the handler resumes only after that
                            ' dialog closes.
                            UserGlassName = TempStr           ' Stored as global,
                            My.Forms.UserRnInput.ShowDialog()

                        Else
                            CurrProg = 0

                            '■硝名より屈折率を検索する
                            iSearchSurf = TempRow
                            jGnameColumn = TempCol
                            ' The catalogue search gets the surface and column through iSearchSurf
                            ' and jGnameColumn. CurrProg = 1 afterwards means it found the name,
                            ' and in that case only the name is rewritten here.
                            ComAnalysis.SearchCtlg(TempStr, CurrProg)
                            If CurrProg = 1 Then    ' 初めの方法で見つかった場合
                                nn = 0 'Flag
                                Lens.Visible = False
                                DEFINI.GLname(TempRow) = TempStr    'Combo-Box Data Store（名のみ）
                                Lens(TempCol, TempRow).Value = TempStr
                                Lens.Visible = True
                            Else '標準ｶﾀﾛｸﾞ内には見つけられなかった
                                nn = 0
                                'もうひとつのカタログを検索する
                                If GLcount > 0 Then
                                    ' Otherwise GLnameC is scanned. The first entry with the same
                                    ' name and at least Nwave indices is copied into Rn and the
                                    ' grid, and nn = 1 marks success; an entry with too few
                                    ' indices is skipped, with a warning only in DevelopMode.
                                    For K3 = 1 To GLcount
                                        If TempStr = GLnameC(K3) And GLnbrWave(K3) >= DEFINI.Nwave Then
                                            '硝材名が一致するものを捜し、それが指定された波長の屈折率をカバー
                                            'していれば該当の硝材名の屈折率を正規配列に取り込む
                                            Lens.Visible = False
                                            For jth = 1 To DEFINI.Nwave
                                                TempNum = DEFINI.GLindx(K3, jth)
                                                DEFINI.Rn(TempRow, jth) = TempNum
                                                Lens.Item(TempCol + 1 + jth, TempRow).Value = DEFINI.LenDot6format(TempNum)
                                            Next jth
                                            Lens.Visible = True
                                            nn = 1 'Set flag
                                            Exit For
                                        ElseIf TempStr = DEFINI.GLnameC(K3) And DEFINI.GLnbrWave(K3) < DEFINI.Nwave Then
                                            If DevelopMode Then 'This warning mode should not act.
                                                MsgOut = "同名硝材はMyｶﾀﾛｸﾞに見つかったが、屈折率数が現在の波長数に不足なので無視する。"
                                                MsgBox(MsgOut, MsgBoxStyle.OkOnly, DEFINI.AppName)
                                            End If
                                        End If
                                    Next K3 'For K3
                                End If 'if GLcount > 0
                            End If 'Else
                            '硝材名がどのカタログにも存在しない場合、元の名前に戻す
                            If CurrProg = 0 And nn = 0 Then
                                ' When neither search succeeds, only the name reverts to WorkName;
                                ' the cleared pick-up and the unlocked index cells keep their new
                                ' state.
                                MsgOut = "硝材名が、どの硝材カタログにも見つかりません。元に戻します。"
                                MsgBox(MsgOut, MsgBoxStyle.OkOnly, DEFINI.AppName)
                                Lens.Visible = False
                                Lens(TempCol, TempRow).Value = WorkName
                                DEFINI.GLname(TempRow) = WorkName

                                Lens.Visible = True
                            End If
                        End If
                        '各λの屈折率入力
                    ElseIf 6 <= TempCol And TempCol <= 5 + DEFINI.Nwave Then

                        ' An index of zero, which is also what Val gives for text with no leading
                        ' number, is replaced by 1, so "abc" is stored as 1.000000.
                        TempNum = Val(Lens(TempCol, TempRow).Value)

                        DEFINI.Rn(TempRow, TempCol - 5) = TempNum

                        If TempNum = 0 Then
                            DEFINI.Rn(TempRow, TempCol - 5) = 1
                            TempNum = 1
                        End If
                        Lens.Item(TempCol, TempRow).Value = DEFINI.LenDot6format(TempNum)

                    ElseIf TempCol = 5 + DEFINI.Nwave + 1 Then '有効半径
                        TempNum = Val(Lens.Item(TempCol, TempRow).Value)

                        ' A negative aperture is rejected and the cell is restored from the text saved
                        ' before the edit.
                        ' A zero aperture is accepted and stored in both Uclap and Clap.
                        If TempNum < 0.0 Then
                            MsgBox("有効半径は正値でなければなりません。元に戻します。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                            Lens.Item(TempCol, TempRow).Value = SavedText '記憶してある値（原値）へ戻す  
                            TempText = ""
                            e.Handled = True
                            Exit Sub
                        End If

                        If TempNum = 0.0 Then
                            DEFINI.Uclap(TempRow) = 0 'uclap
                            DEFINI.Clap(TempRow) = 0  'Clap
                            Lens.Item(TempCol, TempRow).Value = DEFINI.LenDot6format(TempNum) 'Lens

                            TempText = ""
                            e.Handled = True
                        Else
                            DEFINI.Uclap(TempRow) = TempNum 'uclap
                            DEFINI.Clap(TempRow) = TempNum 'Clap 
                            Lens.Item(TempCol, TempRow).Value = DEFINI.LenDot6format(TempNum) 'Lens

                        End If

                    End If 'TempCol

                    Dim ConfirmFlag1 As Short = 0
                    ' Every lens-mode commit ends with ConfirmE. When Cancel comes back nonzero,
                    ' the grid is re-enabled and focused on the edited cell, and the handler
                    ' returns before the Houkou move.
                    ConfirmE(ConfirmFlag1, Cancel)

                    If Cancel Then
                        Lens.CurrentCell = Lens.Item(TempCol, TempRow)
                        Lens.Enabled = True '再度、Enabled とする
                        Lens.Focus()
                        Exit Sub
                    Else

                        Lens.CurrentCell = Lens.Item(TempCol, TempRow)
                        Lens.Focus()

                    End If

                ElseIf LensOrAsp = 2 Then 'Asphespericの場合...
                    ' In aspheric mode, columns map to Xdata, Ydata or Xdatb depending on
                    ' AspD3data. There is no range check and no ConfirmE call here, and Val gives
                    ' 0 for text with no leading number.
                    If TempCol = 1 Then
                        ' In this mode the values are read from the current cell value.
                        DEFINI.Xdata(TempRow) = Val(Lens.CurrentCell.Value)

                    ElseIf TempCol = 2 And DEFINI.AspD3data = 1 Then
                        DEFINI.Ydata(TempRow) = Val(Lens.CurrentCell.Value)

                    ElseIf TempCol = 2 And AspD3data = 2 Then
                        DEFINI.Xdatb(TempRow) = Val(Lens.CurrentCell.Value)
                    ElseIf TempCol = 3 Then
                        DEFINI.Ydata(TempRow) = Val(Lens.CurrentCell.Value)
                    End If
                End If

                ' Houkou picks where the cursor goes after a commit: 0 stays, 1 goes down and 2
                ' goes right, each clamped at the last row or column. Any other value leaves
                ' CurrentCell as set above.
                If Houkou = 0 Then      'Keep original cell
                    Lens.CurrentCell = Lens.Item(TempCol, TempRow)
                ElseIf Houkou = 1 Then  'Next down

                    If TempRow = Lens.RowCount - 1 Then '
                        Lens.CurrentCell = Lens.Item(TempCol, TempRow) ' keep same cell (because last row)
                    Else
                        Lens.CurrentCell = Lens.Item(TempCol, TempRow + 1) ' go to next row
                    End If
                ElseIf Houkou = 2 Then 'go to next col

                    If TempCol = Lens.ColumnCount - 1 Then '
                        Lens.CurrentCell = Lens.Item(TempCol, TempRow) ' keep same cell (because last col)
                    Else
                        Lens.CurrentCell = Lens.Item(TempCol + 1, TempRow) ' go to next col
                    End If

                End If

            Else

                '★ 'BackColor' ： 編集中のセルを表わす
                Lens.Item(TempCol, TempRow).Style.BackColor = System.Drawing.Color.MidnightBlue
                ' Any key other than Return marks the cell as being edited, with white text on
                ' MidnightBlue; Lens_Leave paints the same colours.
                Lens.Item(TempCol, TempRow).Style.ForeColor = System.Drawing.Color.White

                'AscII codes...
                'Numbers:   48 - 57  (0 - 9)
                'UpperCase: 65 - 90  (A - Z)
                'LowerCase: 97 - 122 (a - z)
                'Symbols:   45 - 47  (-./)

                If TempCol = 4 Then 'Glass Mei

                    If Lens.CurrentCell.Value = "" And TempText = "" Then
                        '文字列が消されてしまった時の対処
                    End If
                    ' Escape restores the pre-edit text only when one is stored. An Escape with
                    ' TempText empty falls through to the last branch and is swallowed as an
                    ' invalid symbol.
                    If InputText = KeyEsc And TempText <> "" Then
                        Lens.CurrentCell.Value = TempText
                        TempText = ""
                        e.Handled = True
                    ElseIf InputText = KeyBS Then
                    ElseIf Len(Lens.CurrentCell.Value) >= 12 Then '12文字に制限
                        ' Names stop at 12 characters. Backspace is tested before this check and
                        ' is passed unhandled to the grid, so it still works on a full name.
                        e.Handled = True
                    ElseIf InputText >= "0" And InputText <= "9" Then
                        ' Accepted characters are appended to the value by the handler itself, and
                        ' the key is then marked handled so the grid does not insert it a second
                        ' time.
                        Lens.CurrentCell.Value = Lens.CurrentCell.Value & InputText
                        e.Handled = True
                    ElseIf InputText >= "A" And InputText <= "Z" Then
                        Lens.CurrentCell.Value = Lens.CurrentCell.Value & InputText
                        e.Handled = True
                    ElseIf InputText >= "a" And InputText <= "z" Then
                        ' Lower-case letters are upper-cased as they are typed, so "abc" becomes
                        ' "ABC".
                        Lens.CurrentCell.Value = Lens.CurrentCell.Value & UCase(InputText)
                        e.Handled = True
                    ElseIf InputText = "_" Or InputText = "-" Or InputText = "(" Or InputText = ")" Then
                        Lens.CurrentCell.Value = Lens.CurrentCell.Value & InputText
                        e.Handled = True
                    Else
                        e.Handled = True 'その他の記号は無効とする
                    End If
                Else 'Others
                    If Lens.CurrentCell.Value <> "" And TempText = "" Then
                        '文字列 data が消されてしまった時の対処
                    End If
                    If InputText = KeyEsc And TempText <> "" Then
                        Lens.CurrentCell.Value = TempText
                        TempText = ""
                        e.Handled = True
                    ElseIf InputText = KeyBS Then

                        ' Backspace in numeric columns is done here by dropping the last
                        ' character, and the key is marked handled even on an empty cell.
                        Dim Xword As Short
                        Xword = Len(Lens.CurrentCell.Value) 'tempwordの桁数

                        If Xword > 0 Then
                            Lens.CurrentCell.Value = Lens.CurrentCell.Value.Substring(0, Xword - 1)
                            e.Handled = True
                        Else
                            e.Handled = True
                        End If

                    ElseIf (TempCol = 0 Or TempCol = 2) And Len(Lens.CurrentCell.Value) >= 15 Then
                        '文字が15文字を超えた場合、文字の入力を認めない
                        e.Handled = True
                    ElseIf TempCol >= 6 And TempCol <= 5 + DEFINI.Nwave + 1 _
                        And Len(Lens.CurrentCell.Value) >= 12 Then
                        '文字が12文字を超えた場合、文字の入力を認めない
                        e.Handled = True

                        ' Carefully accept symbols only after checking their
                        ' required (permissive) combinations correctly.
                    ElseIf InputText >= "0" And InputText <= "9" Then
                        ' Length limits are checked before any character: 15 characters for radius
                        ' and thickness, 12 for indices and aperture.
                        Lens.CurrentCell.Value = Lens.CurrentCell.Value & InputText
                    ElseIf InputText = "." And InStr(Lens.CurrentCell.Value, ".") = 0 Then
                        ' A decimal point is accepted only once in the whole text, exponent
                        ' included.
                        Lens.CurrentCell.Value = Lens.CurrentCell.Value & InputText
                    ElseIf InputText = "-" Then
                        ' A minus is accepted only as the first character or right after e or E:
                        ' "1.5e" followed by "-" gives "1.5e-", while "1.5-" is refused.
                        If Lens.CurrentCell.Value = "" Then
                            Lens.CurrentCell.Value = Lens.CurrentCell.Value & InputText 'To accept minus sign
                        ElseIf Microsoft.VisualBasic.Right(Lens.CurrentCell.Value, 1) = "e" Then
                            Lens.CurrentCell.Value = Lens.CurrentCell.Value & InputText 'To accept minus sign
                        ElseIf Microsoft.VisualBasic.Right(Lens.CurrentCell.Value, 1) = "E" Then
                            Lens.CurrentCell.Value = Lens.CurrentCell.Value & InputText 'To accept minus sign
                        Else
                            e.Handled = True  '指数以外の位置のマイナスは認めない
                        End If
                    ElseIf InputText = "e" Or InputText = "E" Then
                        ' An exponent letter, in either case, is accepted once per value and may
                        ' start an empty cell.
                        If Lens.CurrentCell.Value = "" Then
                            Lens.CurrentCell.Value = InputText  'To accept Exponent sign
                        ElseIf InStr(1, Lens.CurrentCell.Value, "e") = 0 _
                            And InStr(1, Lens.CurrentCell.Value, "E") = 0 Then
                            Lens.CurrentCell.Value = Lens.CurrentCell.Value & InputText 'To accept Exponent sign
                        Else
                            e.Handled = True
                        End If
                    Else
                        ' Every other character, including spaces and plus signs, is refused.
                        e.Handled = True 'その他の文字（記号類）は無効とする
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' When the grid loses focus, its current cell is saved in LDrow and LDcol and keeps the
    ''' editing colours.
    ''' </summary>
    Private Sub Lens_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lens.Leave
        ' 現在処理中の Cell を他へ移す場合

        LDrow = Lens.CurrentCell.RowIndex
        LDcol = Lens.CurrentCell.ColumnIndex

        Lens.CurrentCell.Style.BackColor = System.Drawing.Color.MidnightBlue
        Lens.CurrentCell.Style.ForeColor = System.Drawing.Color.White

    End Sub

    Private Sub MIVIRO_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        'リサイズへの対応

        Lens.Location = New Point(0, 145) 'TopLeft から Lens の表示開始位置 
        ' The grid starts 145 pixels below the client top and takes the rest of the client area; a
        ' client area 700 high gives a grid 555 high. This runs only when a resize drag ends.
        Lens.Height = Me.ClientRectangle.Height - 145
        Lens.Width = Me.ClientRectangle.Width

    End Sub

End Class
