' Handles the lens data grid's cell events: it formats numeric cells for display, checks
' right-clicked cells before their menus open, and commits edited text into the surface arrays
' (Rd, cv, Th, GLname, Rn, Clap, Uclap). Control passes through shared flags. CellLeave sets
' EnterKeyFlag only when TempText holds pending input, and CellValidated does nothing while that
' flag is zero. CellValidated parses the cell by column, cancels that item's pickup and solve
' settings, rewrites the cell text, calls ConfirmE and re-enables the menus and buttons. The
' columns used are radius 0, thickness 2, glass 4, indices 6 to 5+Nwave and aperture 5+Nwave+1;
' the column beside each of the first three holds a marker that is blanked unless it reads "V".
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Imports Microsoft.Win32

Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns radius, thickness and index cells into display text; the stored cell value is not
    ''' changed, only the formatted value the grid paints.
    ''' </summary>
    Private Sub Lens_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles Lens.CellFormatting
        Dim cv As Double
        If e.ColumnIndex = 0 Then   'Radius
            cv = Val(e.Value)
            If cv = 0 Then   '曲率半径表示でcvがゼロまたは極小の時を想定
                e.Value = cv.ToString("0.000000")
            ElseIf Math.Abs(cv) >= 100000 Or Math.Abs(cv) < 0.00001 Then
                e.Value = cv.ToString("0.00000E+00")
            Else
                e.Value = cv.ToString("0.000000")
            End If
        ElseIf e.ColumnIndex = 2 Then  'Thickness
            cv = Val(e.Value)
            If cv = 0 Then   'ゼロの時を想定
                e.Value = cv.ToString("0.000000")
            ElseIf Math.Abs(cv) >= 100000 Or Math.Abs(cv) < 0.00001 Then
                e.Value = cv.ToString("0.00000E+00")
            Else
                e.Value = cv.ToString("0.000000")
            End If
        ElseIf 6 <= e.ColumnIndex And e.ColumnIndex <= 5 + Nwave Then 'Refractive Index
            cv = Val(e.Value)
            If cv = 0 Then   'ゼロの時を想定
                e.Value = cv.ToString("0.000000")
            ElseIf Math.Abs(cv) >= 100000 Or Math.Abs(cv) < 0.00001 Then
                e.Value = cv.ToString("0.00000E+00")
            Else
                e.Value = cv.ToString("0.000000")
            End If
        ElseIf e.ColumnIndex = 4 Then  'Glass name
        End If

    End Sub

    ''' <summary>
    ''' Resets the leaving cell to the grid's default back colour and black text. When typed text is
    ''' still pending in TempText, it sets EnterKeyFlag so that CellValidated processes the cell;
    ''' MessageForESC is set to 8.
    ''' </summary>
    Private Sub Lens_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Lens.CellLeave
        Lens.CurrentCell.Style.BackColor = Color.Empty
        Lens.CurrentCell.Style.ForeColor = Color.Black
        If TempText <> "" Then
            EnterKeyFlag = 1 'SetCurrentCellAddress(Cbn, Rbn)が実行される
            MessageForESC = 8
        End If
    End Sub

    ''' <summary>
    ''' A left press only records the current cell in TempRow/TempCol. A right press selects the
    ''' clicked cell and hands its context menu to the grid. For a radius, thickness or glass entry
    ''' that is listed as a variable, it warns that solve or pickup cannot be applied.
    ''' </summary>
    Private Sub Lens_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Lens.CellMouseDown

        Dim iii As Short
        Dim bb As Short
        Dim msg As String

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            TempRow = Lens.CurrentCell.RowIndex
            TempCol = Lens.CurrentCell.ColumnIndex
            If LDcol = TempCol And LDrow = TempRow Then Exit Sub
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then

            Dim save_row As Short
            Dim save_column As Short
            save_row = e.RowIndex
            save_column = e.ColumnIndex
            ' Mono's grid shows no cell's own menu on a right click, only the grid's: it is handed the cell's.
            Lens.ContextMenuStrip = If(save_row < 0 Or save_column < 0, Nothing, Lens.Item(save_column, save_row).ContextMenuStrip)
            ' Headers, the object row 0 and column 0 get no further handling; the menu has already
            ' been set to Nothing for header clicks with negative indexes.
            If save_row < 1 Or save_column < 1 Then Exit Sub

            ' Moving the current cell also updates LDcol/LDrow, which GotFocus uses to restore the
            ' selection.
            If save_row <> Lens.CurrentCell.RowIndex Or save_column <> Lens.CurrentCell.ColumnIndex Then
                Lens.CurrentCell = Lens.Item(save_column, save_row)
                LDcol = save_column
                LDrow = save_row
            End If
            TempRow = Lens.CurrentCell.RowIndex
            TempCol = Lens.CurrentCell.ColumnIndex

            ' The checks in these branches apply only to surfaces 1 to Msurf-1; the same columns
            ' on later rows fall through to the "no pop up menu" messages below.
            If TempCol = 5 + Nwave + 3 And TempRow >= 1 And TempRow < Msurf Then
                'There is no pop up menu for Suppliemetal DATA Cell
            ElseIf TempCol = 5 + Nwave + 2 And TempRow >= 1 And TempRow < Msurf Then
                'There is no pop up menu for Aperture Data Cell
            ElseIf TempCol = 1 And TempRow >= 1 And TempRow < Msurf Then   'Radius
                If Nvariab > 0 Then
                    iii = 0
                    ' Scans the 1-based variable list for a "CV" entry on this surface; the first
                    ' match stops the scan and triggers the warning.
                    For bb = 1 To Nvariab
                        If VariabType(bb) = "CV" And jVariab(bb) = TempRow Then
                            iii = 1
                            Exit For
                        End If
                    Next bb
                    If iii <> 0 Then
                        If Language = "ENG" Then
                            msg = "This curvature radius has been specified as 'variable'."
                            msg += vbCrLf & "It is not specified by 'Solve' or 'Pickup'."
                        Else
                            msg = "この面の曲率(半径)は変数指定されています。"
                            msg = msg & vbCrLf & "ソルブ指定やピックアップ指定はできません。"
                        End If
                        MsgBox(msg, MsgBoxStyle.OkOnly, AppName)
                    End If
                End If
            ElseIf TempCol = 3 And TempRow >= 1 And TempRow < Msurf Then   'Thickness
                If Nvariab > 0 Then
                    iii = 0
                    For bb = 1 To Nvariab
                        If VariabType(bb) = "TH" And jVariab(bb) = TempRow Then
                            iii = 1
                            Exit For
                        End If
                    Next bb
                    If iii <> 0 Then
                        If Language = "ENG" Then
                            msg = "This thickness has been specified as 'variable'."
                            msg += vbCrLf & "It is not specified by 'Solve' or 'Pickup'."
                        Else
                            msg = "この面の面間隔は変数指定されています。"
                            msg = msg & vbCrLf & "ソルブ指定やピックアップ指定はできません。"
                        End If
                        MsgBox(msg, MsgBoxStyle.OkOnly, AppName)
                    End If
                End If
            ElseIf TempCol = 5 And TempRow >= 1 And TempRow <= Msurf - 1 Then   'Glass name
                ' Surface 1 has no glass menu; only surfaces 2 to Msurf-1 are checked for "N1" or
                ' "NV" variable entries.
                If TempRow = 1 Then
                    If Language = "ENG" Then
                        msg = "No pop up menu for this cell."
                    Else
                        msg = "硝材名に対して"
                        msg = msg & "この面で利用できる選択メニューはありません"
                    End If
                    MsgBox(msg, MsgBoxStyle.OkOnly, AppName)
                Else
                    If Nvariab > 0 Then
                        iii = 0
                        For bb = 1 To Nvariab
                            If (VariabType(bb) = "N1" Or VariabType(bb) = "NV") And jVariab(bb) = TempRow Then
                                iii = 1
                                Exit For
                            End If
                        Next bb
                        If iii <> 0 Then
                            If Language = "ENG" Then
                                msg = "The refractive index or abbe number for this cell has been specified as 'variable'."
                                msg += vbCrLf & "Pickup option cannot be used."
                            Else
                                msg = "この面の屈折率あるいはアッベ数は変数指定されています。"
                                msg = msg & vbCrLf & "ピックアップ指定はできません。"
                            End If
                            MsgBox(msg, MsgBoxStyle.OkOnly, AppName)
                        End If
                    End If
                End If
            ElseIf TempCol = 1 Then   '曲率半径の処理
                If Language = "ENG" Then
                    msg = "No pop up menu for this cell."
                Else
                    msg = "曲率半径に対して"
                    msg = msg & "この面で利用できる選択メニューはありません"
                End If
                MsgBox(msg, MsgBoxStyle.OkOnly, AppName)
            ElseIf TempCol = 3 Then   '面間隔の処理
                If Language = "ENG" Then
                    msg = "No pop up menu for this cell."
                Else
                    msg = "面間隔に対して"
                    msg = msg & "この面で利用できる選択メニューはありません"
                End If
                MsgBox(msg, MsgBoxStyle.OkOnly, AppName)
            ElseIf TempCol = 5 Then   '硝材名
                If Language = "ENG" Then
                    msg = "No pop up menu for this cell."
                Else
                    msg = "硝材名に対して"
                    msg = msg & "この面で利用できる選択メニューはありません"
                End If
                MsgBox(msg, MsgBoxStyle.OkOnly, AppName)
            ElseIf TempCol = (5 + Nwave + 2) Then '有効半径
                If Language = "ENG" Then
                    msg = "No pop up menu for this cell."
                Else
                    msg = "有効半径に対して"
                    msg = msg & "この面で利用できる選択メニューはありません"
                End If
                MsgBox(msg, MsgBoxStyle.OkOnly, AppName)
            ElseIf TempCol = (5 + Nwave + 3) Then '付加データ
                If Language = "ENG" Then
                    msg = "No pop up menu for this cell."
                Else
                    msg = "付加データに対して"
                    msg = msg & "この面で利用できる選択メニューはありません"
                End If
                MsgBox(msg, MsgBoxStyle.OkOnly, AppName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only after CellLeave has armed EnterKeyFlag. It parses the committed value by column,
    ''' stores it in the surface arrays and rewrites the cell in six-decimal form. It then calls
    ''' ConfirmE(0, 0) and re-enables editing and drawing controls; only a negative aperture leaves
    ''' early.
    ''' </summary>
    Private Sub Lens_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Lens.CellValidated

        Dim msg As String
        Dim vvv As Double
        Dim wstr As String
        Dim oldCurva As Double
        Dim iii, jjj As Short
        Dim rrr As Double
        Dim yyy As Double
        Dim bbb As Integer
        Dim ccc As Integer
        Dim ii As Integer
        Dim jj As Integer
        Dim kk As Integer

        Dim DataGridView1 As DataGridView = CType(sender, DataGridView)
        ' Any error mark on the row is cleared before the new value is checked.
        DataGridView1.Rows(e.RowIndex).ErrorText = Nothing

        'SetCurrentCellAddress(Cbn, Rbn)実行後に処理を行う
        If EnterKeyFlag = 0 Then Exit Sub
        ' Mono raises CellValidated before it stores the typed text and stores it after; the value left here
        ' is kept in Tag for CellEndEdit.
        If Lens.IsCurrentCellInEditMode Then Lens.Item(e.ColumnIndex, e.RowIndex).Value = Lens.Item(e.ColumnIndex, e.RowIndex).EditedFormattedValue
        If e.ColumnIndex = 0 Then   'Radius
            rrr = Val(Lens.Item(e.ColumnIndex, e.RowIndex).Value)
            Rd(e.RowIndex) = rrr
            cv(e.RowIndex) = 0.0#
            ' Curvature is the reciprocal of the radius only for 1.0E-6 <= |radius| < 1.0E6. For
            ' example, radius 50 gives cv 0.02, while radius 0 or 2.0E6 leaves cv at 0 (flat).
            If 0.000001 <= Math.Abs(rrr) And Math.Abs(rrr) < 1000000 Then
                cv(TempRow) = 1.0# / rrr
            End If
            Lens.Item(e.ColumnIndex, e.RowIndex).Value = LenDot6format(rrr)
            'pick-up option cancelation
            PickCoef(e.RowIndex, 1) = 0#
            PickRefSurf(e.RowIndex, 1) = 0
            'solve option cancelation
            iSolvCv(e.RowIndex) = 0
            CvSolV(e.RowIndex) = 0.0#
            ' Clears the marker beside the radius unless it reads "V", matching the cancelled
            ' pickup and solve.
            If Lens.Item(e.ColumnIndex + 1, e.RowIndex).Value <> "V" Then Lens.Item(e.ColumnIndex + 1, e.RowIndex).Value = " "
        End If
        ObjMinus = 0
        If e.ColumnIndex = 2 Then   'Thickness
            '入力値は常にth(Rbn)へ代入される
            oldCurva = Th(e.RowIndex)
            If e.RowIndex = 0 Then '物体距離は非ゼロ正値でなければならない
                vvv = Val(Lens.Item(e.ColumnIndex, e.RowIndex).Value)
                ' A negative object distance only produces a warning; the typed value is still
                ' stored.
                If vvv < 0.0# Then
                    If Language = "ENG" Then
                        wstr = "*** Caution *** Objctive distance must be more than zero."
                    Else
                        wstr = "*** 警告 *** 物体距離には正値を入力してください。 "
                    End If
                    MsgBox(wstr, MsgBoxStyle.OkOnly, AppName)
                ElseIf Math.Abs(vvv) < 0.000001 Then
                    If Language = "ENG" Then
                        wstr = "Objctive distance smaller than 1.0E-6 is set to 1.0E-06."
                    Else
                        wstr = "1.0E-6より小さい物体距離が指定されました。 " & vbCrLf & "1.0E-06にセットします。"
                    End If
                    MsgBox(wstr, MsgBoxStyle.OkOnly, AppName)
                    vvv = 0.000001
                End If
            Else
                vvv = Val(Lens.Item(e.ColumnIndex, e.RowIndex).Value)
                ' Values beyond ThMax keep their sign but are clamped; for example, if ThMax were
                ' 1000, typing -2500 would store -1000.
                If Math.Abs(vvv) > ThMax Then
                    If vvv > 0.0# Then vvv = ThMax
                    If vvv < 0.0# Then vvv = -1.0# * ThMax
                    If Language = "ENG" Then
                        wstr = "The type-in value more than " + ThMaxStr + " in absolute value"
                        wstr = wstr + vbCrLf & "is replaced to  +/- " + ThMaxStr
                    Else
                        wstr = "ここに 絶対値が " + ThMaxStr + "超の値は入力できません"
                        wstr = wstr + vbCrLf & ThMaxStr + " または -" + ThMaxStr + " に置き換えます"
                    End If
                    MsgBox(wstr)
                End If
            End If
            Th(e.RowIndex) = vvv
            Lens.Item(e.ColumnIndex, e.RowIndex).Value = LenDot6format(vvv)
            'The following is added because the 'IncidentTelecen' is
            '   changed from 1 to 0 in e.ColumnIndex = 3 when 
            '   non-infinity-object cell(Th(0)) is changed into infinite-object cell.
            '   The change from infinity-object cell to non-inf-object cell should
            '   be processed a s follows because the FANG is not updated yet 
            '   when 'ObjHeightSet(oldCurva0)' is executed in the 'FanagleVary'.       
            If TempRow = 0 Then
                ' An object distance at or beyond FinInf counts as infinite, and the field is then
                ' specified as an angle (SysFieldSpec 1) instead of a height (SysFieldSpec 2).
                If Math.Abs(Th(e.RowIndex)) >= FinInf Then
                    IncidentTelecen = 0 'Object at m_infinity
                    If Math.Abs(oldCurva) >= FinInf Then 'inf-obj to inf-obj
                        'nochange
                    Else 'non-inf-object to inf-object
                        ' Converts the old object height to a field angle in degrees using the old
                        ' finite distance still held in SysObj; for example, SCY0 = 10 and SysObj
                        ' = 100 give FANG = -5.71.
                        FANG = -Math.Atan(SCY0 / SysObj) * 180.0# / Pi()
                    End If
                    SysFieldSpec = 1 'FANG
                    FieldSetIni()
                Else
                    SysObj = Th(0)
                    If Math.Abs(oldCurva) >= FinInf Then 'inf-obj to non-inf-object 
                        ' The inverse conversion: with SysObj = 100 and FANG = -5.71, SCY0 = -100
                        ' * tan(-5.71 deg) = 10, so the field is kept when switching back.
                        SCY0 = -SysObj * Math.Tan(FANG * Pi() / 180.0#)
                    Else 'non-inf-object to non-inf-object
                        'nochange
                    End If
                    SysFieldSpec = 2 'SCY
                    FieldSetIni()
                End If
            End If

            'pick-up option cancelation
            PickCoef(e.RowIndex, 2) = 0
            PickRefSurf(e.RowIndex, 2) = 0
            'solve option cancelation
            iSolvTh(e.RowIndex) = 0
            ThSolV(e.RowIndex) = 0.0#
            If Lens.Item(e.ColumnIndex + 1, e.RowIndex).Value <> "V" Then Lens.Item(e.ColumnIndex + 1, e.RowIndex).Value = " "
        End If
        ' This is a separate If from the thickness block and tests TempCol rather than
        ' e.ColumnIndex. WorkName keeps the old glass name so it can be put back on rejection.
        If TempCol = 4 Then   'Glass name
            WorkName = GLname(e.RowIndex)
            wstr = UCase(Lens.Item(TempCol, TempRow).Value)
            GLname(TempRow) = wstr

            Lens.Item(TempCol, TempRow).Value = wstr

            '   pick-up option cancelation
            PickCoef(TempRow, 3) = 0#
            PickRefSurf(TempRow, 3) = 0
            'Set all refractive index are cleared and ready to get new
            'values from catalog search
            For jj = 1 To Nwave
                ' The index cells are unlocked so the values written below, or by the catalog
                ' search, can be placed in them.
                Lens.Item(5 + jj, TempRow).ReadOnly = False
            Next jj
            If Lens.Item(TempCol + 1, TempRow).Value <> "V" Then Lens.Item(TempCol + 1, TempRow).Value = " "
            ' AIR gives index 1 in each wavelength, keeping the sign of the previous surface's
            ' index, so air after a reflection stays at -1.
            If wstr = "AIR" Then
                Lens.Visible = False
                For kk = 1 To Nwave
                    If Rn(TempRow - 1, kk) >= 0.0# Then 'Same sign as the glass name in the previous surface
                        Rn(TempRow, kk) = 1.0#
                        Lens.Item(TempCol + 1 + kk, TempRow).Value = LenDot6format(1.0#)
                    Else
                        Rn(TempRow, kk) = -1.0#
                        Lens.Item(TempCol + 1 + kk, TempRow).Value = LenDot6format(-1.0#)
                    End If
                Next kk
                Lens.Visible = True
            ElseIf wstr = "REFL" Then
                Lens.Visible = False
                ' A mirror takes the previous surface's indices with the opposite sign; for
                ' example, 1.0 becomes -1.0 and -1.0 becomes 1.0.
                For kk = 1 To Nwave 'Invert sign of refractive index given in lens data up to previous surface
                    vvv = -Rn(TempRow - 1, kk)
                    Rn(TempRow, kk) = vvv
                    Lens.Item(TempCol + 1 + kk, TempRow).Value = LenDot6format(vvv)
                Next kk
                Lens.Visible = True
            ElseIf Mid(wstr, 1, 6) = "GLASS_" Then
                If Language = "ENG" Then
                    wstr = "Users cannot use the glass name beginning with 'GLASS_'."
                    wstr += vbCrLf & "Accepted names are AIR, REFL, catalog name provided with system,"
                    wstr += vbCrLf & "or user-defined name beginning with '_'."
                Else
                    wstr = "GLASS_で始まる硝材名をユーザが指定することはできません。AIR, REFL, "
                    wstr += vbCrLf & "メーカーカタログ硝材名, または '_'で始まるユーザ定義硝材名が指定可能です。"
                End If
                MsgBox(wstr, MsgBoxStyle.OkOnly, AppName)
                Lens.Visible = False
                Lens.Item(TempCol, TempRow).Value = WorkName
                GLname(TempRow) = WorkName
                Lens.Visible = True

            ElseIf Mid(wstr, 1, 1) = "_" Then
                ' A name starting with "_" opens the UserRnInput dialog modally. Five index texts
                ' are always prepared, from the absolute values of the current Rn entries.
                UserGlassName = wstr
                RN1text = LenDot6format(Math.Abs(Rn(TempRow, 1)))
                RN2text = LenDot6format(Math.Abs(Rn(TempRow, 2)))
                RN3text = LenDot6format(Math.Abs(Rn(TempRow, 3)))
                RN4text = LenDot6format(Math.Abs(Rn(TempRow, 4)))
                RN5text = LenDot6format(Math.Abs(Rn(TempRow, 5)))
                UserRnInput.ShowDialog()
            Else
                iii = 0
                ' SearchCtlg reports a match through iii; iSearchSurf and jGnameColumn are set
                ' first to name the surface and cell being searched.
                iSearchSurf = TempRow
                jGnameColumn = TempCol
                SearchCtlg(wstr, iii)
                If iii = 1 Then
                    jjj = 0
                    Lens.Visible = False
                    GLname(TempRow) = wstr
                    Lens.Item(TempCol, TempRow).Value = wstr
                    Lens.Visible = True
                Else
                    jjj = 0
                    ' If the system catalog has no match, the user list GLnameC is scanned. Only
                    ' an entry with at least Nwave indices is used, and such a name gets a leading
                    ' "_".
                    If GLcount > 0 Then
                        For ii = 1 To GLcount
                            If wstr = GLnameC(ii) And GLnbrWave(ii) >= Nwave Then
                                Lens.Visible = False
                                wstr = "_" + wstr
                                GLname(TempRow) = wstr
                                Lens.Item(TempCol, TempRow).Value = wstr
                                For kk = 1 To Nwave
                                    yyy = GLindx(ii, kk)
                                    ' The catalog index follows the sign of the previous surface;
                                    ' for example, 1.5168 after a surface with index -1 is stored
                                    ' as -1.5168.
                                    If Rn(TempRow - 1, kk) < 0.0# Then   'sign is inverted because the 
                                        yyy = -yyy
                                    End If
                                    Rn(TempRow, kk) = yyy
                                    Lens.Item(TempCol + 1 + kk, TempRow).Value = LenDot6format(yyy)
                                Next kk
                                Lens.Visible = True
                                jjj = 1
                                Exit For
                            ElseIf wstr = GLnameC(ii) And GLnbrWave(ii) < Nwave Then
                                'if the identical name glass in different configuration is found
                                '    then the following should be ignored.
                                If DevelopMode <> 0 Then
                                    If Language = "ENG" Then
                                        msg = "The specified name found in MyCatalog, but it is ignored "
                                        msg += vbCrLf & "because of the insufficient number of wavelengths."
                                    Else
                                        msg = "同名硝材はMyｶﾀﾛｸﾞに見つかったが、屈折率数が現在の" & _
                                        "波長数に不足なので無視する。"
                                    End If
                                    MsgBox(msg, MsgBoxStyle.OkOnly, AppName)
                                End If
                            End If
                        Next ii
                    End If
                End If
                ' A name found in neither list is reported, and the previous name is put back.
                If iii = 0 And jjj = 0 Then
                    If Language = "ENG" Then
                        wstr = "The specified name is not found in glass catalog. It is back to the original."
                    Else
                        wstr = "硝材名が、どの硝材カタログにも見つかりません。元に戻します。"
                    End If
                    MsgBox(wstr, MsgBoxStyle.OkOnly, AppName)
                    Lens.Visible = False
                    Lens.Item(TempCol, TempRow).Value = WorkName
                    GLname(TempRow) = WorkName
                    Lens.Visible = True
                End If

            End If
        ElseIf TempCol >= 6 And TempCol <= 5 + Nwave Then
            ' A typed index is stored in Rn at column minus 5, so column 6 is wavelength 1; a zero
            ' is replaced by 1.
            vvv = Val(Lens.Item(TempCol, TempRow).Value)
            Rn(TempRow, TempCol - 5) = vvv
            If vvv = 0.0# Then Rn(TempRow, TempCol - 5) = 1.0#
            Lens.Item(TempCol, TempRow).Value = LenDot6format(Rn(TempRow, TempCol - 5))
        ElseIf TempCol = 5 + Nwave + 1 Then   'Aperture radii
            vvv = Val(Lens.Item(TempCol, TempRow).Value)
            ' A negative aperture puts back the aperture shown before (Return has already cleared
            ' TempText) and leaves before ConfirmE and before the controls below are re-enabled.
            If vvv < 0.0# Then
                If Language = "ENG" Then
                    wstr = "Aperture radius must be positive. It is back to the original."
                Else
                    wstr = "有効半径は正値でなければなりません。元に戻します。"
                End If
                MsgBox(wstr, MsgBoxStyle.OkOnly, AppName)
                Lens.Item(TempCol, TempRow).Value = LenDot6format(Clap(TempRow))
                If Lens.IsCurrentCellInEditMode Then Lens.Item(TempCol, TempRow).Tag = Lens.Item(TempCol, TempRow).Value
                TempText = ""
                Exit Sub
            ElseIf vvv = 0.0# Then
                ' A zero aperture clears both aperture arrays and TempText. A positive aperture is
                ' stored in both arrays, and TempText is left as it is.
                Uclap(TempRow) = 0.0#
                Clap(TempRow) = 0.0#
                Lens.Item(TempCol, TempRow).Value = LenDot6format(vvv)
                TempText = ""
            Else
                Uclap(TempRow) = vvv
                Clap(TempRow) = vvv
                Lens.Item(TempCol, TempRow).Value = LenDot6format(vvv)
            End If

        End If
        ' While still editing, the processed value is copied to Tag so that CellEndEdit can
        ' restore it after the grid stores the raw text.
        If Lens.IsCurrentCellInEditMode Then Lens.Item(e.ColumnIndex, e.RowIndex).Tag = Lens.Item(e.ColumnIndex, e.RowIndex).Value
        ccc = 0
        bbb = 0
        ' Both arguments are passed as zero each time this handler reaches here.
        ConfirmE(bbb, ccc)
        ' The drawing window's menus are re-enabled only once a lens has been drawn (LensDrawnFlag
        ' = 1).
        If LensDrawnFlag = 1 Then
            LensDrawG.MnuClose.Enabled = True
            LensDrawG.DrawOption.Enabled = True
            LensDrawG.MnuZoom.Enabled = True
            LensDrawG.Move_Renamed.Enabled = True
            LensDrawG.CopyGraph.Enabled = True
        End If
        MainMenu1.Enabled = True
        EditClose.Enabled = True
        AspDataName.Enabled = True
        LensListButton.Enabled = True
        Kakunin.Enabled = True
        LensDrawButton.Enabled = True
        EditIns.Enabled = True
        EditDel.Enabled = True
        EditCopy.Enabled = True
        EditCut.Enabled = True
        EditPaste.Enabled = True

    End Sub

    ''' <summary>
    ''' No check is made at this stage; all checking is done in CellValidated once the value has
    ''' been committed.
    ''' </summary>
    Private Sub Lens_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles Lens.CellValidating
        Dim DataGridView1 As DataGridView = CType(sender, DataGridView)
    End Sub

    ''' <summary>
    ''' Hooks the key filter onto the grid's text editing control and keeps a reference to that
    ''' control in dgvEditTextBox.
    ''' </summary>
    Private Sub Lens_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles Lens.EditingControlShowing
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            Dim dgv As DataGridView = CType(sender, DataGridView)
            Dim tb As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)
            ' The grid reuses its editing control, so the handler is removed before being added;
            ' otherwise each edit would attach it again and each key press would be handled
            ' several times.
            RemoveHandler tb.KeyPress, AddressOf TextEditCtrl_KeyPress
            AddHandler tb.KeyPress, AddressOf TextEditCtrl_KeyPress
        End If
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            dgvEditTextBox = CType(e.Control, DataGridViewTextBoxEditingControl)
        End If

    End Sub

    ''' <summary>
    ''' Restores the last chosen cell (LDcol/LDrow) when the grid regains focus.
    ''' </summary>
    Private Sub Lens_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lens.GotFocus
        ' LDrow is kept at or below RowCount-2; for example, with 10 rows the highest row restored
        ' is 8, so the last grid row is never selected here.
        If LDrow >= (Lens.RowCount - 1) Then
            LDrow = Lens.RowCount - 2
        End If
        Lens.CurrentCell = Lens.Item(LDcol, LDrow)
    End Sub

    ''' <summary>
    ''' Marking Return as handled stops the grid's own Enter handling, such as moving down a row.
    ''' </summary>
    Private Sub Lens_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Lens.KeyDown
        If e.KeyCode = Keys.Return Then
            e.Handled = True
        End If
    End Sub

End Class
