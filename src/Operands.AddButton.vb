Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Compat = Microsoft.VisualBasic.Compatibility
Partial Friend Class Operands
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Validates the element described by the form's controls and appends it as one new row of the
    ''' shared operand arrays in OptimizeCom. Control runs top-down: an element-count limit, parsing
    ''' of the type code, range checks that depend on the type, mapping of the target mode, and a
    ''' scan of existing rows for a duplicate with the same mode. Each rejection shows a message,
    ''' focuses the control to correct and exits before Noperand or any array changes. On success
    ''' the row is evaluated through OperandFunc, its contribution is set according to the target
    ''' mode, and OperandOut runs between hiding and showing OptimHyouji.
    ''' </summary>
    Private Sub AddButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddButton.Click
        ' ios and ioe become the row's jsOpe and jeOpe. Depending on the type they hold surface
        ' numbers, a wavelength number with a division or ray count, or they stay 0.
        Dim ios, ioe As Short
        ' RefY and RefX are read only for the RAY and YFA/XFA families, and OpeObj only for
        ' families 1 to 4. Otherwise they keep 0 as declared Doubles, and that 0 is stored in the
        ' row and used in the duplicate comparisons.
        Dim RefY, RefX, OpeObj, OpeVal As Double
        Dim OpeType As String = ""
        Dim OpeVig As Double
        Dim OpeMod As String
        ' bufOpa receives the value that OperandFunc computes for the new row near the end.
        Dim bufOpa As Double
        Dim TitleStr, opeStr, optStr As String
        Dim OpeTyp As Short = 0
        Dim iope As Short
        Dim ctxt As String
        Dim ix1 As Short
        Dim jx As Double
        Dim tx As Double
        Dim mhf, mhf1 As Double

        ' The limit is checked before any input is read. Noperand is the count of stored rows, so
        ' when it already equals MaxOperand, adding would make MaxOperand + 1 rows.
        If Noperand >= OptimizeCom.MaxOperand Then
            If Language = "ENG" Then
                optStr = "Exceeds the limit of elements. Not added."
            Else
                optStr = "要素数が制限を超えるので追加できません"
            End If
            ' Every rejection below follows this pattern. A message is shown in English when
            ' Language is "ENG" and in Japanese otherwise, titled with DEFINI.AppName. Focus then
            ' moves to the control to correct, and the method exits. All exits come before the
            ' arrays are extended, so a rejected click leaves Noperand and every OptimizeCom array
            ' unchanged.
            MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
            OpeTypComboBox.Focus()
            Exit Sub
        End If

        ctxt = OpeTypComboBox.Text ' operaton type
        ' s_pointer is a shared field of RevPoland and is set to 0 immediately before nextString
        ' reads ctxt into OpeType. Keep this order if the parsing changes.
        RevPoland.s_pointer = 0
        nextString(ctxt, OpeType) 'OpeType=operation type
        ' LSet pads with spaces or truncates to exactly seven characters. That is why every later
        ' comparison uses seven-character literals such as "SYSLEN " with a trailing space. For
        ' example, "RAYLEN" becomes "RAYLEN ", and "YFANDYA" stays as it is.
        OpeType = LSet(OpeType, 7) '7文字
        ' TitleStr is the three-character prefix that picks the family below, for example "CH_"
        ' from "CH_LC2 " or "SPD" from "SPDRAD ".
        TitleStr = VB.Mid(OpeType, 1, 3)
        opeStr = VB.Mid(OpeType, 4, 3)

        ' Differentiation of various element types
        OpeTyp = 0 '1 : CH_XXX, 2 : RAYXXXX, 3 : SPDXXXX, 4 : YFAXXXX/XFAXXXX, 5 : ROB
        ' Prefixes not listed, such as "SYS", leave OpeTyp at 0. Such types read neither the
        ' object box nor the reference coordinates.
        Select Case TitleStr
            Case "CH_" : OpeTyp = 1
            Case "RAY" : OpeTyp = 2
            Case "SPD" : OpeTyp = 3
            Case "YFA", "XFA" : OpeTyp = 4
            Case "ROB" : OpeTyp = 5
        End Select
        ' Only families 1 to 4 take a value from the object box; ROB and unclassified types keep
        ' OpeObj at 0. Val returns 0 for blank or non-numeric text and reads only the leading
        ' number, so "0.7x" gives 0.7.
        If 0 < OpeTyp And OpeTyp < 5 Then OpeObj = Val(OpeObjBox.Text)

        If 0 < OpeTyp And OpeTyp < 5 Then
            ' This angle check runs only when RayAiming is 1 and the magnitude of Th(0) is at
            ' least 0.1 * 10 ^ 9, that is 1e8. FANG times the object value is then taken as
            ' degrees and must stay below 90. For example, FANG 60 with an object value of 1.6
            ' gives 96 and is rejected, while 1.4 gives 84 and passes.
            If RayAiming = 1 And Math.Abs(Th(0)) >= 0.1# * 10 ^ 9 Then
                jx = FANG * OpeObj
                If Math.Abs(jx) >= 90 Then
                    If Language = "ENG" Then
                        MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    Else
                        MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    End If
                    OpeObjBox.Focus()
                    Exit Sub
                End If

                ' jx becomes the ratio tan(jx) / tan(FANG), with degrees converted to radians. For
                ' example, FANG 30 and object value 0.5 give jx = 15 degrees, so the ratio is
                ' about 0.2679 / 0.5774, roughly 0.464.
                jx = Math.Tan(jx * 3.14159265358979 / 180) / Math.Tan(FANG * 3.14159265358979 / 180)
            End If
        End If

        ' Family 2 (RAY prefix) reads both reference coordinates here. The radius check below and
        ' the later RAY checks and duplicate keys then see the entered values.
        If OpeTyp = 2 Then
            RefY = Val(OpeRefYBox.Text)
            RefX = Val(OpeRefXBox.Text)
        End If
        If OpeTyp = 2 Then
            If RayAiming = 1 Then
                ' With RayAiming 1 the reference point must lie within the unit circle. RefY 0.8
                ' and RefX 0.7 give sqrt(0.64 + 0.49), about 1.063, so the element is rejected.
                ' RefY 0.6 and RefX 0.8 give exactly 1.0 and pass.
                tx = Math.Sqrt(RefY ^ 2 + RefX ^ 2)
                If tx > 1 Then
                    If Language = "ENG" Then
                        MsgBox("Sqrt(X^2+Y^2) must be <=1.0 for 'Wide Angle Ray Aiming Mode' .", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    Else
                        MsgBox("光線照準が広角モードでは、Sqrt(X^2+Y^2) <=1.0 でなければなりません。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    End If
                    OpeRefYBox.Focus()
                    Exit Sub
                End If
            End If
        End If
        ' For the YFA/XFA family the two coordinate boxes are read as a pair of bounds rather than
        ' a point, as the ordering check below requires.
        If OpeTyp = 4 Then
            RefY = Val(OpeRefYBox.Text)
            RefX = Val(OpeRefXBox.Text)

            If RayAiming = 1 Then
                ' Here each coordinate is tested separately against a magnitude of 1.0. Any single
                ' value beyond it, for example 1.2 or -1.5, rejects the element.
                If Math.Abs(RefY) > 1.0# Or Math.Abs(RefX) > 1.0# Then
                    If Language = "ENG" Then
                        MsgBox("Sqrt(X^2+Y^2) must be <=1.0 for 'Wide Angle Ray Aiming Mode' .", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    Else
                        MsgBox("光線照準が広角モードでは、Sqrt(X^2+Y^2) <=1.0 でなければなりません。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    End If
                    OpeRefYBox.Focus()
                    Exit Sub
                End If
            End If
            ' RefY must be strictly below RefX, so equal values also fail. RefY -1 with RefX 1
            ' passes, while 0.5 with 0.5, or 0.8 with -0.2, is rejected.
            If RefY >= RefX Then
                If Language = "ENG" Then
                    MsgBox("Invalid ray coordinate.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("下限座標値が上限座標値以上に指定されました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                OpeRefYBox.Focus()
                Exit Sub
            End If
        End If
        ' Types that match none of the branches below store 0 in both jsOpe and jeOpe.
        ios = 0 : ioe = 0

        '  Pickup surface numbers io and ioe
        If OpeType = "SYSLEN " Then ' SYSLEN i, j
            ' Val returns a Double, and under Option Strict Off the assignment converts it to
            ' Short by rounding to nearest with ties to even, so "3.6" becomes 4. Blank text gives
            ' 0, which is allowed here as a first surface.
            ios = (Val(jsOpeBox.Text))
            ' SYSLEN accepts a first surface from 0 up to Msurf inclusive.
            If ios < 0 Or Msurf < ios Then
                If Language = "ENG" Then
                    optStr = "Invalid Surface Number. " & ios
                Else
                    optStr = "範囲外の面番号" & ios & "が指定されました"
                End If
                MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                jsOpeBox.Focus()
                Exit Sub
            End If
        ElseIf OpeType = "SYSPAY " Or OpeType = "SYSPCY " Or OpeType = "SYSPAU " Or OpeType = "SYSPCU " Then
            ' SYSPAY, SYSPCY, SYSPAU and SYSPCU take a single surface in 1..Msurf. Unlike the
            ' SYSLEN first surface, 0 is not allowed, and ioe stays 0 for these types.
            ios = (Val(jsOpeBox.Text))
            If ios < 1 Or Msurf < ios Then
                If Language = "ENG" Then
                    optStr = "Invalid Surface Number. " & ios
                Else
                    optStr = "範囲外の面番号" & ios & "が指定されました"
                End If
                MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                jsOpeBox.Focus()
                Exit Sub
            End If
        ElseIf OpeType = "SPDRAD " Or OpeType = "YFANDY " Or OpeType = "XFANDX " Or OpeType = "YFANDYA" Or OpeType = "XFANDXA" Then
            ' For SPDRAD and these fan types, the first box holds a wavelength number valid from 0
            ' up to Nwave. With Nwave 3, entries 0 to 3 pass and 4 is rejected.
            ios = (Val(jsOpeBox.Text))
            If ios < 0 Or Nwave < ios Then
                If Language = "ENG" Then
                    MsgBox("Invalid Wavelength number.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("波長指定が不適切です", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                jsOpeBox.Focus()
                Exit Sub
            End If
        ElseIf OpeType = "YFANMAX" Or OpeType = "XFANMAX" Then
            ' YFANMAX and XFANMAX use the same wavelength range, 0..Nwave, as the branch above.
            ios = (Val(jsOpeBox.Text))
            If ios < 0 Or Nwave < ios Then
                If Language = "ENG" Then
                    MsgBox("Invalid Wavelength number.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("波長指定が不適切です", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                jsOpeBox.Focus()
                Exit Sub
            End If
        End If
        If OpeType = "SYSLEN " Then
            ' The SYSLEN last surface must be in 1..Msurf. Together with the ordering check
            ' further down, this keeps 0 <= ios <= ioe <= Msurf with ioe at least 1.
            ioe = (Val(jeOpeBox.Text))
            If ioe < 1 Or ioe > Msurf Then
                If Language = "ENG" Then
                    optStr = "Invalid Surface Number. " & ioe
                Else
                    optStr = "範囲外の面番号" & ioe & "が指定されました"
                End If
                MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                jeOpeBox.Focus()
                Exit Sub
            End If
        ElseIf OpeType = "SPDRAD " Then
            ' For SPDRAD the second box is a division count. Blank or 0 becomes the default 16
            ' before the range check, so only nonzero entries outside 4..32, such as 2 or 40, are
            ' rejected.
            ioe = Val(jeOpeBox.Text)
            If ioe = 0 Then ioe = 16
            If ioe < 4 Or ioe > 32 Then
                If Language = "ENG" Then
                    MsgBox("Division number must be >=4 and <=32", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("開口分割数の下限値は４、上限値は32です。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                jeOpeBox.Focus()
                Exit Sub
            End If
        ElseIf OpeType = "YFANDY " Or OpeType = "XFANDX " Or OpeType = "YFANDYA" Or OpeType = "XFANDXA" Or OpeType = "YFANMAX" Or OpeType = "XFANMAX" Then
            ' For the six fan types the second box is a ray count. Blank or 0 becomes the default
            ' 11, and the allowed range is 3..21, so 25 is rejected.
            ioe = Val(jeOpeBox.Text)
            If ioe = 0 Then ioe = 11
            If ioe < 3 Or ioe > 21 Then
                If Language = "ENG" Then
                    MsgBox("Number of rays must be >=3 and <=21", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("光線本数の下限値は３、上限値は21です。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                jeOpeBox.Focus()
                Exit Sub
            End If
        End If
        'Check the combination of the wavelength number and the element
        If OpeType = "SYSAC2 " Or OpeType = "CH_LC2 " Then
            If Nwave < 2 Then
                If Language = "ENG" Then
                    MsgBox("Number of wavelengths must be larger than 1 for this element.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("この要素を指定するためには２以上の波長数が必要です", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                OpeTypComboBox.Focus()
                Exit Sub
            End If
        End If
        If OpeType = "SYSAC3 " Or OpeType = "CH_LC3 " Then
            If Nwave < 3 Then
                If Language = "ENG" Then
                    MsgBox("Number of wavelengths must be larger than 2 for this element.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("この要素を指定するためには３以上の波長数が必要です", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                OpeTypComboBox.Focus()
                Exit Sub
            End If
        End If

        ' This ordering check runs after both SYSLEN numbers were range-checked. Equal numbers
        ' pass, for example 3 and 3, while 5 and 3 is rejected.
        If OpeType = "SYSLEN " Then 'io<ioの観察
            If ios > ioe Then
                If Language = "ENG" Then
                    MsgBox("First Surface Number must be <= Last Surface Number.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                Else
                    MsgBox("開始面番号i < 終了面番号j が必要です。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                End If
                jsOpeBox.Focus()
                Exit Sub
            End If
        End If

        ' RAYLEN repeats the unit-circle test on the RefY and RefX read earlier for the RAY
        ' family, then takes one surface number.
        If OpeType = "RAYLEN " Then 'Surface number of ray tracing
            If RayAiming = 1 Then
                mhf = Math.Sqrt(RefY ^ 2 + RefX ^ 2)
                If mhf > 1 Then
                    If Language = "ENG" Then
                        MsgBox("Sqrt(X^2+Y^2) must be <=1.0 for 'Wide Angle Ray Aiming Mode' .", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    Else
                        MsgBox("光線照準が広角モードでは、Sqrt(X^2+Y^2) <=1.0 でなければなりません。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    End If
                    OpeRefYBox.Focus()
                    Exit Sub
                End If
            End If
            ios = Val(jsOpeBox.Text)
            ' The RAYLEN surface must be below Msurf, so with Msurf 10 the values 0..9 pass and 10
            ' is rejected.
            If ios < 0 Or ios >= Msurf Then
                If Language = "ENG" Then
                    optStr = "Invalid Surface Number. " & ios
                Else
                    optStr = "範囲外の面番号" & ios & "が指定されました"
                End If
                MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                jsOpeBox.Focus()
                Exit Sub
            End If

            ' ioe mirrors ios, so the row carries the same single surface in both fields.
            ioe = ios
        End If
        ' Unlike RAYLEN, these ray types turn a blank or 0 surface into Msurf, the last surface,
        ' and accept up to Msurf itself. ioe again mirrors ios.
        If OpeType = "RAYCOY " Or OpeType = "RAYCOX " _
            Or OpeType = "RAYTANY" Or OpeType = "RAYTANX" _
            Or OpeType = "RAYIANG" Or OpeType = "RAYRANG" _
            Or OpeType = "RAY_DY " Or OpeType = "RAY_DX " _
             Or OpeType = "RAY_DR " Or OpeType = "RAYCODY" Then
            If RayAiming = 1 Then
                mhf1 = Math.Sqrt(RefY ^ 2 + RefX ^ 2)
                If mhf1 > 1.0# Then
                    If Language = "ENG" Then
                        MsgBox("Sqrt(X^2+Y^2) must be <=1.0 for 'Wide Angle Ray Aiming Mode' .", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    Else
                        MsgBox("光線照準が広角モードでは、Sqrt(X^2+Y^2) <=1.0 でなければなりません。", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    End If
                    OpeRefYBox.Focus()
                    Exit Sub
                End If
            End If
            ios = Val(jsOpeBox.Text)
            ' The substitution happens before the range test, so 0 reaches it only when Msurf is
            ' 0. With Msurf 12, blank gives 12 and 13 is rejected.
            If ios = 0 Then ios = Msurf

            If ios < 0 Or Msurf < ios Then
                If Language = "ENG" Then
                    optStr = "Invalid Surface Number. " & ios
                Else
                    optStr = "範囲外の面番号" & ios & "が指定されました"
                End If
                MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                jsOpeBox.Focus()
                Exit Sub
            End If
            ioe = ios
        End If

        ' The mode is found by comparing the visible text with combo items 0 to 3, which map to
        ' TGT, HIB, LOB and DSP. Any other text, including an empty box, falls back to TGT. The
        ' duplicate scan and the evaluation at the end compare this stored code, not the displayed
        ' text.
        OpeMod = OpeTgtModeComboBox.Text
        If OpeMod = Compat.VB6.GetItemString(OpeTgtModeComboBox, 0) Then
            OpeMod = "TGT"
        ElseIf OpeMod = Compat.VB6.GetItemString(OpeTgtModeComboBox, 1) Then
            OpeMod = "HIB"
        ElseIf OpeMod = Compat.VB6.GetItemString(OpeTgtModeComboBox, 2) Then
            OpeMod = "LOB"
        ElseIf OpeMod = Compat.VB6.GetItemString(OpeTgtModeComboBox, 3) Then
            OpeMod = "DSP"
        Else
            OpeMod = "TGT"
        End If
        ' The duplicate scan walks stored rows 1..Noperand and looks only at rows with the same
        ' mode code, so the same element may exist once per mode. Each type defines its own key,
        ' and the first match shows a message and exits. Types with no test below can be added any
        ' number of times.
        If Noperand >= 1 Then
            For iope = 1 To Noperand
                If OpeMod = OpeTgtMode(iope) Then
                    ' SYSEFL, SYSPOW, SYSMAG and SYSNAI are keyed on type and mode alone, as are
                    ' SYSAC2, SYSAC3 and ROBUST further down. Each may appear at most once per
                    ' mode.
                    If OpeType = "SYSEFL " And OpeType = OptimizeCom.OpeType(iope) Then
                        '当該モードの演算子SYSEFLが存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "SYSEFL with the same target mode already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモードの要素SYSEFLは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "SYSPOW " And OpeType = OptimizeCom.OpeType(iope) Then
                        '当該モードの演算子SYSPOWが存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "SYSPOW with the same target mode already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモードの要素SYSPOWは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "SYSMAG " And OpeType = OptimizeCom.OpeType(iope) Then
                        '当該モードの演算子SYSMAGが存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "SYSMAG with the same target mode already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモードの要素SYSMAGは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "SYSNAI " And OpeType = OptimizeCom.OpeType(iope) Then
                        '当該モードの演算子SYSNAIが存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "SYSNAI with the same target mode already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモードの要素SYSNAIは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    ' SYSLEN is keyed on both surface numbers. SYSLEN 1,5 and SYSLEN 2,5 can
                    ' coexist in the same mode, while a second 1,5 is refused.
                    If OpeType = "SYSLEN " And OpeType = OptimizeCom.OpeType(iope) And ios = OptimizeCom.jsOpe(iope) And ioe = OptimizeCom.jeOpe(iope) Then
                        '当該モードの演算子SYSLENが固定パラメータ(surface numbers)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "SYSLEN with the same target mode and the same surface numbers already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ面番号の要素SYSLENは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "SYSAC2 " And OpeType = OptimizeCom.OpeType(iope) Then
                        '当該モードの演算子SYSAC2が存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "SYSAC2 with the same target mode already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモードの要素SYSAC2は既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "SYSAC3 " And OpeType = OptimizeCom.OpeType(iope) Then
                        '当該モードの演算子SYSAC3が存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "SYSAC3 with the same target mode already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモードの要素SYSAC3は既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    ' The SYSPAY, SYSPCY, SYSPAU and SYSPCU tests compare only the first surface;
                    ' jeOpe is 0 for all of them.
                    If OpeType = "SYSPAY " And OpeType = OptimizeCom.OpeType(iope) And ios = OptimizeCom.jsOpe(iope) Then
                        '当該モードの演算子SYSPAYが存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "SYSPAY with the same target mode and the same surface number already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ面番号の要素SYSPAYは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "SYSPCY " And OpeType = OptimizeCom.OpeType(iope) And ios = OptimizeCom.jsOpe(iope) Then
                        '当該モードの演算子SYSPCYが存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "SYSPCY with the same target mode and the same surface number already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ面番号の要素SYSPCYは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "SYSPAU " And OpeType = OptimizeCom.OpeType(iope) And ios = OptimizeCom.jsOpe(iope) Then
                        '当該モードの演算子SYSPAUが存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "SYSPAU with the same target mode and the same surface number already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ面番号の要素SYSPAUは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "SYSPCU " And OpeType = OptimizeCom.OpeType(iope) And ios = OptimizeCom.jsOpe(iope) Then
                        '当該モードの演算子SYSPCUが存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "SYSPCU with the same target mode and the same surface number already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ面番号の要素SYSPCUは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    ' CH_DIS%, CH_LC2 and CH_LC3 are keyed on the object value. The test is exact
                    ' Double equality of Val results, so "0.5" and ".50" match, while 0.5 and
                    ' 0.5000001 do not.
                    If OpeType = "CH_DIS%" And OpeType = OptimizeCom.OpeType(iope) And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子CH_DIS%が同じ物点と共に存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "CH_DIS% with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素CH_DIS%は既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "CH_LC2 " And OpeType = OptimizeCom.OpeType(iope) And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子CH_LC2が同じ物点を共に存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "CH_LC2 with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素CH_LC2は既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "CH_LC3 " And OpeType = OptimizeCom.OpeType(iope) And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子CH_LC3が同じ物点を共に存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "CH_LC3 with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素CH_LC3は既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If

                    ' RAYLEN, RAYCOY, RAYCOX, RAYTANY, RAYTANX and RAYCODY are keyed on the full
                    ' ray: object value, both reference coordinates and the surface number. VB's
                    ' And does not short-circuit, so every array read in the condition happens for
                    ' each row regardless of the type test.
                    If OpeType = "RAYLEN " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) _
                        And RefY = OptimizeCom.OpeRefY(iope) _
                        And RefX = OptimizeCom.OpeRefX(iope) _
                        And ios = OptimizeCom.jsOpe(iope) Then
                        '当該モードの演算子RAYLENが固定パラメータ(surface numbers)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "RAYLEN with the same target mode and the same ray already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ光線の要素RAYLENは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "RAYCOY " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) _
                        And RefY = OptimizeCom.OpeRefY(iope) _
                        And RefX = OptimizeCom.OpeRefX(iope) _
                        And ios = OptimizeCom.jsOpe(iope) Then
                        '当該モードの演算子RAYCOYが固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "RAYCOY with the same target mode and the same ray already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ光線の要素RAYCOYは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "RAYCOX " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) _
                        And RefY = OptimizeCom.OpeRefY(iope) _
                        And RefX = OptimizeCom.OpeRefX(iope) _
                        And ios = OptimizeCom.jsOpe(iope) Then
                        '当該モードの演算子RAYCOXが固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "RAYCOX with the same target mode and the same ray already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ光線の要素RAYCOXは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "RAYTANY" And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) _
                        And RefY = OptimizeCom.OpeRefY(iope) _
                        And RefX = OptimizeCom.OpeRefX(iope) _
                        And ios = OptimizeCom.jsOpe(iope) Then
                        '当該モードの演算子RAYTANYが固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "RAYTANY with the same target mode and the same ray already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ光線の要素RAYTANYは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "RAYTANX" And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) _
                        And RefY = OptimizeCom.OpeRefY(iope) _
                        And RefX = OptimizeCom.OpeRefX(iope) _
                        And ios = OptimizeCom.jsOpe(iope) Then
                        '当該モードの演算子RAYTANXが固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "RAYTANX with the same target mode and the same ray already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ光線の要素RAYTANXは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    ' SPDRAD compares the object value and the wavelength number but not the
                    ' division count in jeOpe. A second SPDRAD that differs only in division count
                    ' is still refused.
                    If OpeType = "SPDRAD " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) _
                        And ios = OptimizeCom.jsOpe(iope) Then
                        '当該モードの演算子SPDRADが固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "SPDRAD with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素SPDRADは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    ' CH_ASM, CH_ASS, CH_ASD and CH_ASZ are keyed on the object value only.
                    If OpeType = "CH_ASM " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子CH_ASMが固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "CH_ASM with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素CH_ASMは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "CH_ASS " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子CH_ASSが固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "CH_ASS with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素CH_ASSは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "CH_ASD " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子CH_ASDが固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "CH_ASD with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素CH_ASDは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "CH_ASZ " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子CH_ASZが固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "CH_ASZ with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素CH_ASZは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    ' RAYIANG and RAYRANG compare only the object value. Rows that differ only in
                    ' reference coordinates or surface count as duplicates.
                    If OpeType = "RAYIANG" And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子RAYIANGが固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "RAYIANG with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素RAYIANGは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "RAYRANG" And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子RAYRANGが固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "RAYRANG with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素RAYRANGは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    ' RAY_DY, RAY_DX and RAY_DR compare the object value and both reference
                    ' coordinates, but not the surface number. The same ray at a different surface
                    ' is therefore refused.
                    If OpeType = "RAY_DY " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) _
                        And RefY = OptimizeCom.OpeRefY(iope) _
                        And RefX = OptimizeCom.OpeRefX(iope) Then
                        '当該モードの演算子RAY_DY が固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "RAY_DY with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素RAY_DY は既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "RAY_DX " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) _
                        And RefY = OptimizeCom.OpeRefY(iope) _
                        And RefX = OptimizeCom.OpeRefX(iope) Then
                        '当該モードの演算子RAY_DX が固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "RAY_DX with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素RAY_DX は既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "RAY_DR " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) _
                        And RefY = OptimizeCom.OpeRefY(iope) _
                        And RefX = OptimizeCom.OpeRefX(iope) Then
                        '当該モードの演算子RAY_DR が固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "RAY_DR with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素RAY_DR は既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "RAYCODY" And OpeType = OptimizeCom.OpeType(iope) _
                       And OpeObj = OptimizeCom.OpeObj(iope) _
                       And RefY = OptimizeCom.OpeRefY(iope) _
                       And RefX = OptimizeCom.OpeRefX(iope) _
                       And ios = OptimizeCom.jsOpe(iope) Then
                        '当該モードの演算子RAYCODYが固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "RAYCODY with the same target mode and the same ray already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ光線の要素RAYCODYは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    ' The six fan types compare only the object value. The wavelength in jsOpe,
                    ' the ray count in jeOpe and the bounds in RefY and RefX are not part of the
                    ' key.
                    If OpeType = "YFANDY " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子YFANDY が固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "YFANDY with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素YFANDYは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "XFANDX " And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子XFANDX が固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "XFANDX with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素XFANDXは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "YFANDYA" And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子YFANDYA が固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "YFANDYA with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素YFANDYAは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "XFANDXA" And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子XFANDXA が固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "XFANDXA with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素XFANDXAは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "YFANMAX" And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子YFANMAX が固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "YFANMAX with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素YFANMAXは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    If OpeType = "XFANMAX" And OpeType = OptimizeCom.OpeType(iope) _
                        And OpeObj = OptimizeCom.OpeObj(iope) Then
                        '当該モードの演算子XFANMAX が固定パラメータ(物点番号、初期値)と共に存在する場合
                        '警告メッセージと終了　重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "XFANMAX with the same target mode and the same object point already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモード、同じ物点の要素XFANMAXは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                    ' ROBUST is limited to one row per mode.
                    If OpeType = "ROBUST " And OpeType = OptimizeCom.OpeType(iope) Then
                        '当該モードの演算子ROBUSTが存在する場合警告メッセージと終了
                        '重複追加はエラー
                        If Language = "ENG" Then
                            optStr = "ROBUST with the same target mode already exists. "
                            optStr = optStr & vbCrLf & "Not added. "
                        Else
                            optStr = "同じモードの要素ROBUSTは既に有ります。 "
                            optStr = optStr & vbCrLf & "追加できません。 "
                        End If
                        MsgBox(optStr, MsgBoxStyle.OkOnly, DEFINI.AppName)
                        OpeTypComboBox.Focus()
                        Exit Sub
                    End If
                End If
            Next iope
        End If
        ' Target and weight come through Val, so blank boxes give 0. A weight of 0 makes the
        ' squared-error contribution computed at the end 0 for any value.
        OpeVal = Val(OpeTargetBox.Text)
        OpeVig = Val(OpeWeightBox.Text)
        ' ROBUST sets the shared robust flag and resets the vignetting values to defaults: F1VigYL
        ' -1, F1VigYU and F1VigXU 1, and F0VigYU and RobustFobY 1.
        If OpeType = "ROBUST " Then 'When the type of element is ROBUST
            IRobust = 1
            RobustFobY = 1.0#
            F0VigYU = 1.0#
            F1VigYL = -1.0#
            F1VigYU = 1.0#
            F1VigXU = 1.0#
            ' The loop copies the lower Y, upper Y and upper X values from each vignetting set
            ' whose VigObjV is exactly 1.0. If several sets match, the last one wins. With Nvigset
            ' 0 or no match, the defaults above stay.
            For ix1 = 1 To Nvigset
                If VigObjV(ix1) = 1.0# Then
                    F1VigYL = VigYLV(ix1)
                    F1VigYU = VigYUV(ix1)
                    F1VigXU = VigXUV(ix1)
                End If
            Next ix1
        End If

        ' Extend array
        Noperand = Noperand + 1
        ' Noperand was just incremented, and each ReDim Preserve grows one parallel array to upper
        ' bound Noperand while keeping rows 1..Noperand-1. All thirteen arrays are indexed by the
        ' same row number, so any array added to the row must be resized here as well. jOpe and
        ' OpeWeightedValue get the new slot but are not assigned in this method.
        ReDim Preserve OptimizeCom.OpeType(Noperand)
        ReDim Preserve OptimizeCom.jsOpe(Noperand)
        ReDim Preserve OptimizeCom.jeOpe(Noperand)
        ReDim Preserve OptimizeCom.jOpe(Noperand)
        ReDim Preserve OptimizeCom.OpeTgtMode(Noperand)
        ReDim Preserve OptimizeCom.OpeTarget(Noperand)
        ReDim Preserve OptimizeCom.OpeWeight(Noperand)
        ReDim Preserve OptimizeCom.OpeObj(Noperand)
        ReDim Preserve OptimizeCom.OpeRefY(Noperand)
        ReDim Preserve OptimizeCom.OpeRefX(Noperand)
        ReDim Preserve OptimizeCom.OpeElmt(Noperand)
        ReDim Preserve OptimizeCom.OpeValue(Noperand)
        ReDim Preserve OptimizeCom.OpeWeightedValue(Noperand)

        ' The input fields are stored before OperandFunc runs. OperandFunc is given only the row
        ' index, so the row must be complete at that index when it is called.
        OptimizeCom.OpeType(Noperand) = OpeType
        OptimizeCom.OpeObj(Noperand) = OpeObj
        OptimizeCom.OpeRefY(Noperand) = RefY
        OptimizeCom.OpeRefX(Noperand) = RefX
        OptimizeCom.jsOpe(Noperand) = ios
        OptimizeCom.jeOpe(Noperand) = ioe
        OptimizeCom.OpeTarget(Noperand) = OpeVal
        OptimizeCom.OpeTgtMode(Noperand) = OpeMod
        OptimizeCom.OpeWeight(Noperand) = OpeVig

        ' OperandFunc computes the current value of the new element. The value comes back in
        ' bufOpa and is kept as OpeElmt.
        OperandFunc(Noperand, bufOpa)
        OptimizeCom.OpeElmt(Noperand) = bufOpa
        If OpeType = "ROBUST " Then IRobust = 1
        ' A ROBUST row with target 0 takes its current value as the target. For example, a current
        ' value of 0.37 becomes the target 0.37, so the initial contribution is (0.37 - 0.37)^2 *
        ' weight = 0. A nonzero entered target is kept.
        If OpeType = "ROBUST " And OpeVal = 0 Then OptimizeCom.OpeTarget(Noperand) = bufOpa
        ' Evaluate the operand value
        If bufOpa >= 0.1# * 10 ^ 16 Then
            ' Element values at or above 0.1 * 10 ^ 16, that is 1e15, store that value as the
            ' contribution instead of a squared error. This keeps the stored contribution bounded
            ' when the element value is huge.
            OptimizeCom.OpeValue(Noperand) = 0.1# * 10 ^ 16
        Else
            ' HIB rows contribute 0 while the value is at or below the target, LOB rows while it
            ' is at or above, and DSP rows always. TGT rows, and HIB or LOB rows on the other side
            ' of the target, contribute (value - target)^2 * weight. For example, HIB with target
            ' 50 and weight 2 gives 0 for value 48 and 4 * 2 = 8 for value 52. TGT with target
            ' 100, value 97 and weight 0.5 gives 9 * 0.5 = 4.5.
            If (OptimizeCom.OpeTgtMode(Noperand) = "HIB" And OptimizeCom.OpeElmt(Noperand) <= OptimizeCom.OpeTarget(Noperand)) Then
                OptimizeCom.OpeValue(Noperand) = 0.0#
            ElseIf (OptimizeCom.OpeTgtMode(Noperand) = "LOB" And OptimizeCom.OpeTarget(Noperand) <= OptimizeCom.OpeElmt(Noperand)) Then
                OptimizeCom.OpeValue(Noperand) = 0.0#
            ElseIf (OptimizeCom.OpeTgtMode(Noperand) = "DSP") Then
                OptimizeCom.OpeValue(Noperand) = 0.0#
            Else
                ' OpeVig is the same weight just stored as OpeWeight for this row.
                OptimizeCom.OpeValue(Noperand) = (bufOpa - OptimizeCom.OpeTarget(Noperand)) ^ 2.0# * OpeVig
            End If
        End If

        ' OptimHyouji is hidden while OperandOut runs and shown again afterward, so the window
        ' reappears once the output step has run with the new row included.
        OptimHyouji.Hide()
        OptimizeCom.OperandOut()
        OptimHyouji.Show()

    End Sub

End Class
