' Handles the Change button of the Operands form. It reads the row number, element type, object
' value, ray coordinates, surface or count fields, target mode, target and weight from the form's
' controls, validates them, and overwrites that existing row of the OptimizeCom operand arrays in
' place. Validation is a chain of guard checks whose scope depends on a jType category set from
' the chosen type. A duplicate scan over all rows refuses a change that would repeat another row's
' key. After storing, NMinterface.OperandFunc evaluates the row, its weighted value is derived
' from the target mode, a ROBUST row may be re-evaluated, and the OptimHyouji display is refreshed
' through OptimizeCom.OperandOut.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class Operands
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Every rejection below follows one pattern: a message box, focus moved to the offending
    ''' control, then Exit Sub. Nothing in OptimizeCom or ComAnalysis is written until every check
    ''' has passed, so a refused click leaves the operand table unchanged.
    ''' </summary>
    Private Sub ChangeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChangeButton.Click
        ' jjs and jje end up in jsOpe and jeOpe. Depending on the type they hold a surface range,
        ' a wavelength number, a division or ray count, or a single surface. They stay 0 for types
        ' that read neither box.
        Dim jjs, jje As Short
        ' jj is the object value, jy and jx the ray coordinates. Each stays 0 unless its type
        ' category reads it, and those zeros are stored and compared as well.
        Dim jy, jj, jx As Double
        Dim qwork As String
        Dim ig, wt As Double
        ' kurikaeshi first holds the row found by the duplicate scan, then is reused as the index
        ' of the row being rewritten.
        Dim kurikaeshi As Short
        Dim qmode As String
        Dim jItw As Double
        Dim jxworks, kBuf, jyworks As String
        Dim ii As Short
        Dim jType As Short
        ' Row number being changed, 1-based to match the OptimizeCom arrays.
        Dim jj1 As Integer
        ' jknoakaz holds the first ROBUST row when it must be re-evaluated, and 0 otherwise.
        Dim jkwork, jknoakaz As Short
        ' Rayflag is an angle derived from the object value; Val1 to Val3 hold the radial ray
        ' coordinate for each aiming check.
        Dim Rayflag, Val1, Val2, Val3 As Double

        '-------------------------------------------------------------------------------------------------
        If OptimizeCom.Noperand <= 0 Then
            ' With no operands there is no row to change, so the click is refused before any field
            ' is read.
            If ComAnalysis.Language = "ENG" Then
                kBuf = "Not found the indicated elerment to change or delete."
            Else
                kBuf = "変更または削除対象の要素は見つかりません。"
            End If
            MsgBox(kBuf, MsgBoxStyle.OkOnly, DEFINI.AppName)
            OpeTypComboBox.Focus()
            Exit Sub
        End If


        '-------------------------------------------------------------------------------------------------
        ' 要素番号をチェックする
        '-------------------------------------------------------------------------------------------------
        jj1 = Val(OpeNbrBox.Text)
        ' Val returns 0 for text that does not start with a number, so a blank or non-numeric box
        ' fails this range test. A fractional entry is rounded when converted to Integer, e.g.
        ' "2.5" becomes 2 by banker's rounding. Valid rows are 1 through Noperand inclusive.
        If jj1 < 1 Or OptimizeCom.Noperand < jj1 Then
            If ComAnalysis.Language = "ENG" Then
                kBuf = "Invalid Element Number"
            Else
                kBuf = "範囲外の要素番号 " & jj1 & " が指定されました"
            End If
            MsgBox(kBuf, MsgBoxStyle.OkOnly, DEFINI.AppName)
            OpeNbrBox.Focus()
            Exit Sub
        End If

        '-------------------------------------------------------------------------------------------------
        'オペランド要素の種類を識別する
        '-------------------------------------------------------------------------------------------------
        jType = 0
        ' Maps the combo text to its list position and from there to a fixed 7-character operand
        ' code. Six-letter names are padded with a trailing space so they compare equal to stored
        ' OpeType strings. jType groups the codes: 0 needs no object value, 1 is the CH_ codes, 2
        ' the single-ray RAY codes, 3 SPDRAD, 4 the fan codes, 5 ROBUST.
        qwork = OpeTypComboBox.Text
        ' Matching is by displayed text, so this chain's order must follow the item order of
        ' OpeTypComboBox; reordering the combo items alone would change which code is stored.
        If qwork = VB6.GetItemString(OpeTypComboBox, 0) Then
            qwork = "SYSEFL "
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 1) Then
            qwork = "SYSPOW "
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 2) Then
            qwork = "SYSMAG "
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 3) Then
            qwork = "SYSNAI "
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 4) Then
            qwork = "SYSLEN "
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 5) Then
            qwork = "SYSAC2 "
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 6) Then
            qwork = "SYSAC3 "
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 7) Then
            qwork = "SYSPAY "
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 8) Then
            qwork = "SYSPCY "
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 9) Then
            qwork = "SYSPAU "
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 10) Then
            qwork = "SYSPCU "
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 11) Then
            ' CH_DIS% fills its seventh character with % instead of padding, and stored rows must
            ' use the same spelling for the duplicate scan to match.
            qwork = "CH_DIS%" : jType = 1
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 12) Then
            qwork = "CH_LC2 " : jType = 1
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 13) Then
            qwork = "CH_LC3 " : jType = 1
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 14) Then
            qwork = "SPDRAD " : jType = 3
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 15) Then
            qwork = "RAYLEN " : jType = 2
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 16) Then
            qwork = "RAYCOY " : jType = 2
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 17) Then
            qwork = "RAYCOX " : jType = 2
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 18) Then
            qwork = "RAYTANY" : jType = 2
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 19) Then
            qwork = "RAYTANX" : jType = 2
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 20) Then
            qwork = "CH_ASM " : jType = 1
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 21) Then
            qwork = "CH_ASS " : jType = 1
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 22) Then
            qwork = "CH_ASZ " : jType = 1
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 23) Then
            qwork = "CH_ASD " : jType = 1
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 24) Then
            qwork = "RAYIANG" : jType = 2
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 25) Then
            qwork = "RAYRANG" : jType = 2
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 26) Then
            qwork = "RAY_DY " : jType = 2
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 27) Then
            qwork = "RAY_DX " : jType = 2
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 28) Then
            qwork = "RAY_DR " : jType = 2
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 29) Then
            qwork = "RAYCODY" : jType = 2
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 30) Then
            qwork = "YFANDY " : jType = 4
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 31) Then
            qwork = "XFANDX " : jType = 4
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 32) Then
            qwork = "YFANMAX" : jType = 4
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 33) Then
            qwork = "XFANMAX" : jType = 4
        ElseIf qwork = VB6.GetItemString(OpeTypComboBox, 34) Then
            qwork = "ROBUST " : jType = 5
        Else
            ' Text typed into the combo that matches no list item lands here.
            If ComAnalysis.Language = "ENG" Then
                kBuf = "Invalid Element Type"
                MsgBox(kBuf, MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("要素タイプが正しく選択されていません", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
            OpeTypComboBox.Focus()
            Exit Sub
        End If
        jxworks = Mid(qwork, 1, 3)
        jyworks = Mid(qwork, 4, 3)

        '-------------------------------------------------------------------------------------------------
        '物体値・光線座標をチェックする
        '-------------------------------------------------------------------------------------------------
        If 0 < jType And jType < 5 Then jj = Val(OpeObjBox.Text)
        ' The object value is read only for categories 1 to 4. This check applies only with
        ' RayAiming 1 and an absolute Th(0) of at least 1e8.
        If 0 < jType And jType < 5 Then
            If ComAnalysis.RayAiming = 1 And System.Math.Abs(DEFINI.Th(0)) >= 100000000.0# Then
                ' The object value scales FANG to an angle. With FANG 20, object value 0.5 gives
                ' 10 degrees and passes, while object value 5 gives 100 and is refused.
                Rayflag = ComAnalysis.FANG * jj
                If System.Math.Abs(Rayflag) >= 90 Then
                    If ComAnalysis.Language = "ENG" Then
                        kBuf = "Field Angle must be less than 90deg."
                        MsgBox(kBuf, MsgBoxStyle.OkOnly, DEFINI.AppName)
                    Else
                        MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    End If
                    OpeObjBox.Focus()
                    Exit Sub
                End If
                ' Converts the angle to a ratio of tangents against FANG. For the 10-degree
                ' example this is tan 10° / tan 20°, about 0.176 / 0.364 ≈ 0.48.
                Rayflag = System.Math.Tan(Rayflag * 3.14159265358979 / 180.0#) / System.Math.Tan(ComAnalysis.FANG * 3.14159265358979 / 180.0#)
            End If
        End If

        ' Category 2 reads both coordinates even when aiming is off, and in that mode they are
        ' stored without a range test.
        If jType = 2 Then
            jy = Val(OpeRefYBox.Text)
            jx = Val(OpeRefXBox.Text)
        End If
        If jType = 2 Then
            ' With RayAiming 1 the point must lie within the unit circle. For example, 0.6 and 0.8
            ' give exactly 1.0 and pass, while 0.8 and 0.7 give about 1.063 and are refused.
            If ComAnalysis.RayAiming = 1 Then
                Val1 = System.Math.Sqrt(jy ^ 2 + jx ^ 2)
                If Val1 > 1.0# Then
                    If ComAnalysis.Language = "ENG" Then
                        MsgBox("Sqrt(X^2+Y^2) must be <=1.0 for 'Wide Angle Ray Aiming Mode' .", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    Else
                        MsgBox("光線照準が広角モードでは、Sqrt(X^2+Y^2) <=1.0 でなければなりません。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    End If
                    OpeRefYBox.Focus()
                    Exit Sub
                End If
            End If
        End If

        ' For fan codes the two boxes hold a pair of limits rather than a point: jy is the lower
        ' and jx the upper coordinate.
        If jType = 4 Then
            jy = Val(OpeRefYBox.Text)
            jx = Val(OpeRefXBox.Text)
            If ComAnalysis.RayAiming = 1 Then
                ' Here each limit is compared with 1 on its own, so jy = -1 and jx = 1 pass even
                ' though their radial value is about 1.41.
                If System.Math.Abs(jy) > 1.0# Or System.Math.Abs(jx) > 1.0# Then
                    If ComAnalysis.Language = "ENG" Then
                        MsgBox("Sqrt(X^2+Y^2) must be <=1.0 for 'Wide Angle Ray Aiming Mode' .", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    Else
                        MsgBox("光線照準が広角モードでは、Sqrt(X^2+Y^2) <=1.0 でなければなりません。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    End If
                    OpeRefYBox.Focus()
                    Exit Sub
                End If
            End If
            ' The lower limit must be strictly below the upper one; equal values such as 0.5 and
            ' 0.5 are refused.
            If jy >= jx Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Invalid ray coordinate.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("下限座標値が上限座標値以上に指定されました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                OpeRefYBox.Focus()
                Exit Sub
            End If
        End If

        '----------------------------------------------------------------
        '面番号をチェックする
        '----------------------------------------------------------------
        If qwork = "SYSLEN " Then
            ' Clamping to the Short range before assignment keeps a huge entry from overflowing
            ' the Short conversion. The SYSLEN start surface may be 0 up to Msurf.
            jjs = System.Math.Min(System.Math.Max(Val(jsOpeBox.Text), Short.MinValue), Short.MaxValue)
            If jjs < 0 Or DEFINI.Msurf < jjs Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Invalid surface number.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("範囲外の面番号が指定されました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                jsOpeBox.Focus()
                Exit Sub
            End If
        ElseIf qwork = "SYSPAY " Or qwork = "SYSPCY " Or qwork = "SYSPAU " Or qwork = "SYSPCU " Then
            ' The SYSP codes need a surface from 1 to Msurf and have no end surface. Without a
            ' clamp, an entry beyond the Short range raises an overflow exception on conversion
            ' instead of reaching the message.
            jjs = Val(jsOpeBox.Text)
            If jjs < 1 Or DEFINI.Msurf < jjs Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Invalid surface number.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("範囲外の面番号が指定されました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                jsOpeBox.Focus()
                Exit Sub
            End If
        ElseIf qwork = "SPDRAD " Or qwork = "YFANDY " Or qwork = "XFANDX " Or qwork = "YFANDYA" Or qwork = "XFANDXA" Then
            ' For SPDRAD and the fan codes this box holds a wavelength number, accepted from 0 to
            ' Nwave.
            jjs = Val(jsOpeBox.Text)
            If jjs < 0 Or DEFINI.Nwave < jjs Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Invalid wavelength number.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("波長指定が不適切です", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                jsOpeBox.Focus()
                Exit Sub
            End If
        ElseIf qwork = "YFANMAX" Or qwork = "XFANMAX" Then
            jjs = Val(jsOpeBox.Text)
            If jjs < 0 Or DEFINI.Nwave < jjs Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Invalid wavelength number.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("波長指定が不適切です", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                jsOpeBox.Focus()
                Exit Sub
            End If
        End If
        If qwork = "SYSLEN " Then
            ' The end surface must be 1 to Msurf. Its order against jjs is tested further down,
            ' after the wavelength-count checks.
            jje = Val(jeOpeBox.Text)
            If jje < 1 Or DEFINI.Msurf < jje Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Invalid surface number.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("範囲外の面番号が指定されました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                jeOpeBox.Focus()
                Exit Sub
            End If
        ElseIf qwork = "SPDRAD " Then
            jje = Val(jeOpeBox.Text)
            ' A blank or zero entry defaults the division number to 16 before the 4-to-32 range
            ' test, so leaving the box empty is accepted.
            If jje = 0 Then jje = 16
            If jje < 4 Or 32 < jje Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Division number must be >=4 and <=32.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("開口分割数の下限値は４、上限値は32です。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                jeOpeBox.Focus()
                Exit Sub
            End If
        ElseIf qwork = "YFANDY " Or qwork = "XFANDX " Or qwork = "YFANDYA" Or qwork = "XFANDXA" Or qwork = "YFANMAX" Or qwork = "XFANMAX" Then
            jje = Val(jeOpeBox.Text)
            ' Likewise a zero ray count defaults to 11. The accepted range is 3 to 21, and this
            ' message is shown only in Japanese.
            If jje = 0 Then jje = 11
            If jje < 3 Or 21 < jje Then
                MsgBox("光線本数の下限値は３、上限値は21です。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                jeOpeBox.Focus()
                Exit Sub
            End If
        End If

        '----------------------------------------------------------------
        '波長本数をチェックする
        '----------------------------------------------------------------
        If qwork = "SYSAC2 " Or qwork = "CH_LC2 " Then
            ' Codes ending in 2 or 3 need at least that many wavelengths in DEFINI.Nwave. The
            ' fault lies with the chosen type, so focus returns to the type combo.
            If DEFINI.Nwave < 2 Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Number of wavelengths must be >=2 for this element.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("この要素を指定するためには２以上の波長数が必要です", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                OpeTypComboBox.Focus()
                Exit Sub
            End If
        End If
        If qwork = "SYSAC3 " Or qwork = "CH_LC3 " Then
            If DEFINI.Nwave < 3 Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("Number of wavelengths must be >=3 for this element.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("この要素を指定するためには３以上の波長数が必要です", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                OpeTypComboBox.Focus()
                Exit Sub
            End If
        End If

        '----------------------------------------------------------------
        '開始面番号＜終了面番号かどうか
        '----------------------------------------------------------------
        If qwork = "SYSLEN " Then
            ' Equal start and end surfaces pass; only a start greater than the end, e.g. 5 and 3,
            ' is refused.
            If jjs > jje Then
                If ComAnalysis.Language = "ENG" Then
                    MsgBox("First surface number must be <= Last surface number.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("開始面番号i < 終了面番号j が必要です。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                jsOpeBox.Focus()
                Exit Sub
            End If
        End If

        '------------------------------------------------------------------------------------
        ' *光線種類の場合* 面番号が確定する
        '------------------------------------------------------------------------------------
        If qwork = "RAYLEN " Then
            If ComAnalysis.RayAiming = 1 Then
                Val2 = System.Math.Sqrt(jy ^ 2 + jx ^ 2)
                If Val2 > 1.0# Then
                    If ComAnalysis.Language = "ENG" Then
                        MsgBox("Sqrt(X^2+Y^2) must be <=1.0 for 'Wide Angle Ray Aiming Mode' .", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    Else
                        MsgBox("光線照準が広角モードでは、Sqrt(X^2+Y^2) <=1.0 でなければなりません。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    End If
                    OpeRefYBox.Focus()
                    Exit Sub
                End If
            End If
            ' RAYLEN takes one surface from the start box, 0 to Msurf - 1, and copies it to jje.
            ' Unlike the other ray codes, 0 is kept as given and Msurf itself is out of range.
            jjs = Val(jsOpeBox.Text)
            If jjs < 0 Or DEFINI.Msurf <= jjs Then
                If ComAnalysis.Language = "ENG" Then
                    kBuf = "Invalid surface number." & CStr(jjs)
                Else
                    kBuf = "範囲外の面番号" & CStr(jjs) & "が指定されました"
                End If
                MsgBox(kBuf, MsgBoxStyle.OkOnly, DEFINI.AppName)
                jsOpeBox.Focus()
                Exit Sub
            End If
            jje = jjs
        End If

        '------------------------------------------------------------------------------------
        '座標値・角度 系の光線の場合面番号が確定する
        '------------------------------------------------------------------------------------
        If qwork = "RAYCOY " Or qwork = "RAYCOX " Or qwork = "RAYTANY" Or qwork = "RAYTANX" Or qwork = "RAYIANG" Or qwork = "RAYRANG" Or qwork = "RAY_DY " Or qwork = "RAY_DX " Or qwork = "RAY_DR " Or qwork = "RAYCODY" Then
            If ComAnalysis.RayAiming = 1 Then
                Val3 = System.Math.Sqrt(jy ^ 2 + jx ^ 2)
                If Val3 > 1.0# Then
                    If ComAnalysis.Language = "ENG" Then
                        MsgBox("Sqrt(X^2+Y^2) must be <=1.0 for 'Wide Angle Ray Aiming Mode' .", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    Else
                        MsgBox("光線照準が広角モードでは、Sqrt(X^2+Y^2) <=1.0 でなければなりません。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    End If
                    OpeRefYBox.Focus()
                    Exit Sub
                End If
            End If
            jjs = Val(jsOpeBox.Text)
            ' A 0 or blank surface means the last surface: with Msurf 12, a blank box becomes 12.
            ' After this default, only negative or over-Msurf values can fail.
            If jjs = 0 Then jjs = DEFINI.Msurf
            If jjs < 0 Or DEFINI.Msurf < jjs Then
                If ComAnalysis.Language = "ENG" Then
                    kBuf = "Invalid surface number" & CStr(jjs)
                Else
                    kBuf = "範囲外の面番号" & CStr(jjs) & "が指定されました"
                End If
                MsgBox(kBuf, MsgBoxStyle.OkOnly, DEFINI.AppName)
                jsOpeBox.Focus()
                Exit Sub
            End If
            jje = jjs
        End If

        ' Target mode is decoded the same way, by matching the combo text to item positions 0 to
        ' 3. Unmatched text falls back to TGT instead of being refused.
        qmode = OpeTgtModeComboBox.Text

        If qmode = VB6.GetItemString(OpeTgtModeComboBox, 0) Then
            qmode = "TGT"
        ElseIf qmode = VB6.GetItemString(OpeTgtModeComboBox, 1) Then
            qmode = "HIB"
        ElseIf qmode = VB6.GetItemString(OpeTgtModeComboBox, 2) Then
            qmode = "LOB"
        ElseIf qmode = VB6.GetItemString(OpeTgtModeComboBox, 3) Then
            qmode = "DSP"
        Else
            qmode = "TGT"
        End If


        '-------------------------------------------------------------------------------------------------
        ' 変更した要素が、他の行の要素と重複する場合はエラー(終了）
        '-------------------------------------------------------------------------------------------------
        kurikaeshi = 0
        ' Compares the edited values with every row of the same target mode, with exact Double
        ' equality. The key is type alone for the plain SYS codes, SYSAC2/3 and ROBUST; surfaces
        ' for SYSLEN and the SYSP codes; object value for CH_ and fan codes; object value and
        ' wavelength for SPDRAD; object value, both coordinates and surface for the single-ray
        ' codes.
        If OptimizeCom.Noperand >= 1 Then
            ' Exit For stops at the first matching row, so kurikaeshi ends as the lowest-numbered
            ' match.
            For ii = 1 To OptimizeCom.Noperand
                If qmode = OptimizeCom.OpeTgtMode(ii) Then
                    If (qwork = "SYSEFL ") And qwork = OptimizeCom.OpeType(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "SYSPOW ") And qwork = OptimizeCom.OpeType(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "SYSMAG ") And qwork = OptimizeCom.OpeType(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "SYSNAI ") And qwork = OptimizeCom.OpeType(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "SYSLEN ") And qwork = OptimizeCom.OpeType(ii) And jjs = OptimizeCom.jsOpe(ii) And jje = OptimizeCom.jeOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "SYSAC2 ") And qwork = OptimizeCom.OpeType(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "SYSAC3 ") And qwork = OptimizeCom.OpeType(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "SYSPAY ") And qwork = OptimizeCom.OpeType(ii) And (jjs = OptimizeCom.jsOpe(ii)) Then kurikaeshi = ii : Exit For
                    If (qwork = "SYSPCY ") And qwork = OptimizeCom.OpeType(ii) And (jjs = OptimizeCom.jsOpe(ii)) Then kurikaeshi = ii : Exit For
                    If (qwork = "SYSPAU ") And qwork = OptimizeCom.OpeType(ii) And (jjs = OptimizeCom.jsOpe(ii)) Then kurikaeshi = ii : Exit For
                    If (qwork = "SYSPCU ") And qwork = OptimizeCom.OpeType(ii) And (jjs = OptimizeCom.jsOpe(ii)) Then kurikaeshi = ii : Exit For
                    If (qwork = "CH_DIS%") And qwork = OptimizeCom.OpeType(ii) And (jj = OptimizeCom.OpeObj(ii)) Then kurikaeshi = ii : Exit For
                    If (qwork = "CH_LC2 ") And qwork = OptimizeCom.OpeType(ii) And (jj = OptimizeCom.OpeObj(ii)) Then kurikaeshi = ii : Exit For
                    If (qwork = "CH_LC3 ") And qwork = OptimizeCom.OpeType(ii) And (jj = OptimizeCom.OpeObj(ii)) Then kurikaeshi = ii : Exit For
                    If (qwork = "SPDRAD ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) And jjs = OptimizeCom.jsOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "RAYLEN ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) And jy = OptimizeCom.OpeRefY(ii) And jx = OptimizeCom.OpeRefX(ii) And jjs = OptimizeCom.jsOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "RAYCOY ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) And jy = OptimizeCom.OpeRefY(ii) And jx = OptimizeCom.OpeRefX(ii) And jjs = OptimizeCom.jsOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "RAYCOX ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) And jy = OptimizeCom.OpeRefY(ii) And jx = OptimizeCom.OpeRefX(ii) And jjs = OptimizeCom.jsOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "RAYTANY") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) And jy = OptimizeCom.OpeRefY(ii) And jx = OptimizeCom.OpeRefX(ii) And jjs = OptimizeCom.jsOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "RAYTANX") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) And jy = OptimizeCom.OpeRefY(ii) And jx = OptimizeCom.OpeRefX(ii) And jjs = OptimizeCom.jsOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "CH_ASM ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "CH_ASS ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "CH_ASD ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "CH_ASZ ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "RAYIANG") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) And jy = OptimizeCom.OpeRefY(ii) And jx = OptimizeCom.OpeRefX(ii) And jjs = OptimizeCom.jsOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "RAYRANG") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) And jy = OptimizeCom.OpeRefY(ii) And jx = OptimizeCom.OpeRefX(ii) And jjs = OptimizeCom.jsOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "RAY_DY ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) And jy = OptimizeCom.OpeRefY(ii) And jx = OptimizeCom.OpeRefX(ii) And jjs = OptimizeCom.jsOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "RAY_DX ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) And jy = OptimizeCom.OpeRefY(ii) And jx = OptimizeCom.OpeRefX(ii) And jjs = OptimizeCom.jsOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "RAY_DR ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) And jy = OptimizeCom.OpeRefY(ii) And jx = OptimizeCom.OpeRefX(ii) And jjs = OptimizeCom.jsOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "YFANDY ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "XFANDX ") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "YFANDYA") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "XFANDXA") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "YFANMAX") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "XFANMAX") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "RAYCODY") And qwork = OptimizeCom.OpeType(ii) And jj = OptimizeCom.OpeObj(ii) And jy = OptimizeCom.OpeRefY(ii) And jx = OptimizeCom.OpeRefX(ii) And jjs = OptimizeCom.jsOpe(ii) Then kurikaeshi = ii : Exit For
                    If (qwork = "ROBUST ") And qwork = OptimizeCom.OpeType(ii) Then kurikaeshi = ii : Exit For
                End If
            Next
        End If
        ' A match on the row being edited is only its own old content and is allowed, so
        ' re-submitting a row with just a new target or weight works. A match on any other row
        ' refuses the change.
        If kurikaeshi <> 0 And kurikaeshi <> jj1 Then
            If ComAnalysis.Language = "ENG" Then
                kBuf = "Not changed. The same element with the same target mode already exis. " & CStr(kurikaeshi)
            Else
                kBuf = "同じ目標値モードの同じ要素が既にあり（要素番号" & CStr(kurikaeshi) & "）重複します。" & vbCrLf & "変更できません。"
            End If
            MsgBox(kBuf, MsgBoxStyle.OkOnly, DEFINI.AppName)
            OpeTypComboBox.Focus()
            Exit Sub
        End If

        '-------------------------------------------------------------------------------------------------
        'ここでアプリケーションプログラムと入れ替える
        '-------------------------------------------------------------------------------------------------
        ig = Val(OpeTargetBox.Text)
        ' Target and weight are read without checks; Val gives 0 for blank or non-numeric text.
        wt = Val(OpeWeightBox.Text)

        ' Choosing ROBUST turns IRobust on and resets the stored limits to defaults: RobustFobY 1,
        ' F0VigYU 1, and the F1 limits -1, 1 and 1.
        If qwork = "ROBUST " Then
            ComAnalysis.IRobust = 1
            ComAnalysis.RobustFobY = 1.0#
            ComAnalysis.F0VigYU = 1.0#
            ComAnalysis.F1VigYL = -1.0#
            ComAnalysis.F1VigYU = 1.0#
            ComAnalysis.F1VigXU = 1.0#
            ' Each of the Nvigset entries whose VigObjV is exactly 1.0 overwrites the F1 limits,
            ' and the loop never stops early, so the last such entry wins. If entries 2 and 5 both
            ' qualify, entry 5's values are kept; with none, the defaults stay.
            For jkwork = 1 To ComAnalysis.Nvigset
                If ComAnalysis.VigObjV(jkwork) = 1.0# Then
                    ComAnalysis.F1VigYL = ComAnalysis.VigYLV(jkwork)
                    ComAnalysis.F1VigYU = ComAnalysis.VigYUV(jkwork)
                    ComAnalysis.F1VigXU = ComAnalysis.VigXUV(jkwork)
                End If
            Next
        End If
        ' Writes all nine stored fields of the edited row, overwriting it in place. Fields the
        ' code does not use still receive 0 or the defaults chosen above.
        kurikaeshi = jj1
        OptimizeCom.OpeType(kurikaeshi) = qwork
        OptimizeCom.OpeObj(kurikaeshi) = jj
        OptimizeCom.OpeRefY(kurikaeshi) = jy
        OptimizeCom.OpeRefX(kurikaeshi) = jx
        OptimizeCom.jsOpe(kurikaeshi) = jjs
        OptimizeCom.jeOpe(kurikaeshi) = jje
        OptimizeCom.OpeTarget(kurikaeshi) = ig
        OptimizeCom.OpeTgtMode(kurikaeshi) = qmode
        OptimizeCom.OpeWeight(kurikaeshi) = wt
        ' Evaluation runs only after the row is fully stored, because OperandFunc receives the row
        ' index rather than the values. Whatever it leaves in jItw becomes OpeElmt.
        Call NMinterface.OperandFunc(kurikaeshi, jItw)
        OptimizeCom.OpeElmt(kurikaeshi) = jItw
        ' Values of 1e15 or more are stored as exactly 1e15, with no target or weight applied.
        If jItw >= 1.0# * 10 ^ 15 Then
            OptimizeCom.OpeValue(kurikaeshi) = 1.0# * 10 ^ 15
        Else
            ' HIB and LOB are one-sided: HIB costs nothing while the element is at or below
            ' target, LOB while it is at or above, and DSP never contributes. Otherwise the cost
            ' is weighted squared error: target 50, element 52, weight 2 gives (52-50)^2 * 2 = 8.
            ' A HIB row gives the same 8, but 0 for element 48.
            If OptimizeCom.OpeTgtMode(kurikaeshi) = "HIB" And OptimizeCom.OpeElmt(kurikaeshi) <= OptimizeCom.OpeTarget(kurikaeshi) Then
                OptimizeCom.OpeValue(kurikaeshi) = 0.0#
            ElseIf OptimizeCom.OpeTgtMode(kurikaeshi) = "LOB" And OptimizeCom.OpeTarget(kurikaeshi) <= OptimizeCom.OpeElmt(kurikaeshi) Then
                OptimizeCom.OpeValue(kurikaeshi) = 0.0#
            ElseIf OptimizeCom.OpeTgtMode(kurikaeshi) = "DSP" Then
                OptimizeCom.OpeValue(kurikaeshi) = 0.0#
            Else
                OptimizeCom.OpeValue(kurikaeshi) = (jItw - ig) ^ 2 * wt
            End If
        End If


        'キーワード 'YFANDY ', 'XFANDX ' が物体値1で指定された場合、ROBUST要素を再計算する
        jknoakaz = 0
        ' After a YFANDY or XFANDX row with object value exactly 1 is stored, the first ROBUST
        ' row, if any, is located for re-evaluation. With none found, jknoakaz stays 0 and the
        ' step is skipped.
        If (qwork = "YFANDY " And jj = 1.0#) Or (qwork = "XFANDX " And jj = 1.0#) Then
            For jkwork = 1 To OptimizeCom.Noperand
                If OptimizeCom.OpeType(jkwork) = "ROBUST " Then
                    jknoakaz = jkwork : Exit For
                End If
            Next
        End If
        If jknoakaz <> 0 Then
            ' IRobust is set to 1 before evaluating. The cost then uses the ROBUST row's own
            ' stored target, mode and weight, with the same cap and one-sided rules as above.
            ComAnalysis.IRobust = 1
            Call NMinterface.OperandFunc(jknoakaz, jItw)
            OptimizeCom.OpeElmt(jknoakaz) = jItw
            If jItw >= 1.0# * 10 ^ 15 Then
                OptimizeCom.OpeValue(jknoakaz) = 1.0# * 10 ^ 15
            Else
                If OptimizeCom.OpeTgtMode(jknoakaz) = "HIB" And OptimizeCom.OpeElmt(jknoakaz) <= OptimizeCom.OpeTarget(jknoakaz) Then
                    OptimizeCom.OpeValue(jknoakaz) = 0.0#
                ElseIf OptimizeCom.OpeTgtMode(jknoakaz) = "LOB" And OptimizeCom.OpeTarget(jknoakaz) <= OptimizeCom.OpeElmt(jknoakaz) Then
                    OptimizeCom.OpeValue(jknoakaz) = 0.0#
                ElseIf OptimizeCom.OpeTgtMode(jknoakaz) = "DSP" Then
                    OptimizeCom.OpeValue(jknoakaz) = 0.0#
                Else
                    OptimizeCom.OpeValue(jknoakaz) = (jItw - OptimizeCom.OpeTarget(jknoakaz)) ^ 2 * OptimizeCom.OpeWeight(jknoakaz)
                End If
            End If
        End If

        ' The result form is hidden while OperandOut runs and shown again afterwards.
        OptimHyouji.Hide()
        Call OptimizeCom.OperandOut()
        OptimHyouji.Show()


    End Sub
End Class
