' Two routines on the Operands form work on the list of evaluation-function elements, held in
' arrays such as OpeType, OpeObj and OpeTarget that are indexed from 1 to Noperand.
' TemplateOperand runs only when the list is empty. It appends a fixed default set through
' AddOperand and then refreshes the display by hiding OptimHyouji, calling OperandOut and showing
' it again. EditingOperand checks an element number, reads that element from the arrays and loads
' its type, target mode, target and weight into the form's combo boxes and text boxes. User
' messages are in English when ComAnalysis.Language is "ENG" and in Japanese otherwise.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class Operands
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the default list in this order: a YFANDY element at OpeObj 0, then YFANDY/XFANDX
    ''' pairs at 0.5, 0.7 and 1.0, then SYSEFL, then CH_DIS% twice. That is ten AddOperand calls.
    ''' </summary>
    Private Sub TemplateOperand()
        '-----------------------------------------------------------------------
        '   最良化関数の雛形作り
        '-----------------------------------------------------------------------

        Dim msg As String = ""
        Dim s, E As Short
        Dim jBase As Short = 0
        Dim jOpe As Short

        'オペランドチェック
        If Noperand >= 1 Then
            '最初の１個だけ可能
            If ComAnalysis.Language = "ENG" Then
                msg = "This function works for the case no element exists."
            Else
                msg = "この機能は、評価関数要素が既に存在している場合には使えません。"
            End If
            MsgBox(msg, MsgBoxStyle.OkOnly, DEFINI.AppName)
            OpeNbrBox.Focus()
            Exit Sub
        End If

        ' Execution reaches this line only when Noperand is below 1, so the count is forced to
        ' zero before the appends below.
        Noperand = 0

        'デフォルト最良化関数の設定
        Dim OpeType0 As String
        Dim OpeObj0, OpeWeight0, OpeTarget0 As Double
        Dim OpeTgtMode0 As String
        Dim OpeNbr0 As Short
        Dim OpeRefX0, OpeRefY0 As Double

        ' Each block sets all nine locals again before calling AddOperand, so values from the
        ' previous element do not carry over. Only the type, OpeObj, OpeRefY, E and sometimes
        ' OpeNbr0 and the mode change between blocks.
        OpeType0 = "YFANDY "
        OpeObj0 = 0.0R
        OpeRefY0 = 0.0R
        OpeRefX0 = 1.0R
        OpeNbr0 = 0
        E = 6
        OpeTarget0 = 0.0R
        OpeWeight0 = 1.0R
        OpeTgtMode0 = "TGT"
        AddOperand(OpeType0, OpeObj0, OpeRefY0, OpeRefX0, OpeNbr0, E, OpeTarget0, OpeWeight0, OpeTgtMode0)

        OpeType0 = "YFANDY "
        OpeObj0 = 0.5R
        OpeRefY0 = -1.0R
        OpeRefX0 = 1.0R
        OpeNbr0 = 0
        E = 11
        OpeTarget0 = 0.0R
        OpeWeight0 = 1.0R
        OpeTgtMode0 = "TGT"
        AddOperand(OpeType0, OpeObj0, OpeRefY0, OpeRefX0, OpeNbr0, E, OpeTarget0, OpeWeight0, OpeTgtMode0)

        OpeType0 = "XFANDX "
        OpeObj0 = 0.5R
        OpeRefY0 = 0.0R
        OpeRefX0 = 1.0R
        OpeNbr0 = 0
        E = 6
        OpeTarget0 = 0.0R
        OpeWeight0 = 1.0R
        OpeTgtMode0 = "TGT"
        AddOperand(OpeType0, OpeObj0, OpeRefY0, OpeRefX0, OpeNbr0, E, OpeTarget0, OpeWeight0, OpeTgtMode0)

        OpeType0 = "YFANDY "
        OpeObj0 = 0.7R
        OpeRefY0 = -1.0R
        OpeRefX0 = 1.0R
        OpeNbr0 = 0
        E = 11
        OpeTarget0 = 0.0R
        OpeWeight0 = 1.0R
        OpeTgtMode0 = "TGT"
        AddOperand(OpeType0, OpeObj0, OpeRefY0, OpeRefX0, OpeNbr0, E, OpeTarget0, OpeWeight0, OpeTgtMode0)

        OpeType0 = "XFANDX "
        OpeObj0 = 0.7R
        OpeRefY0 = 0.0R
        OpeRefX0 = 1.0R
        E = 0
        E = 6
        OpeTarget0 = 0.0R
        OpeWeight0 = 1.0R
        OpeTgtMode0 = "TGT"
        AddOperand(OpeType0, OpeObj0, OpeRefY0, OpeRefX0, OpeNbr0, E, OpeTarget0, OpeWeight0, OpeTgtMode0)

        OpeType0 = "YFANDY "
        OpeObj0 = 1.0R
        OpeRefY0 = -1.0R
        OpeRefX0 = 1.0R
        OpeNbr0 = 0
        E = 11
        OpeTarget0 = 0.0R
        OpeWeight0 = 1.0R
        OpeTgtMode0 = "TGT"
        AddOperand(OpeType0, OpeObj0, OpeRefY0, OpeRefX0, OpeNbr0, E, OpeTarget0, OpeWeight0, OpeTgtMode0)

        OpeType0 = "XFANDX "
        OpeObj0 = 1.0R
        OpeRefY0 = 0.0R
        OpeRefX0 = 1.0R
        OpeNbr0 = 0
        E = 6
        OpeTarget0 = 0.0R
        OpeWeight0 = 1.0R
        OpeTgtMode0 = "TGT"
        AddOperand(OpeType0, OpeObj0, OpeRefY0, OpeRefX0, OpeNbr0, E, OpeTarget0, OpeWeight0, OpeTgtMode0)

        OpeType0 = "SYSEFL "
        OpeObj0 = 0.0R
        OpeRefY0 = -1.0R
        OpeRefX0 = 1.0R
        OpeNbr0 = 1
        ' E is taken from the current surface count rather than a constant, and CShort narrows it
        ' to Short. For example, Msurf = 12 gives E = 11.
        E = CShort(Msurf - 1)
        ' The target is copied from the current SysEFL value and paired with mode "DSP". This
        ' element therefore depends on SysEFL being computed before the template is built.
        OpeTarget0 = SysEFL
        OpeWeight0 = 1.0R
        OpeTgtMode0 = "DSP"
        AddOperand(OpeType0, OpeObj0, OpeRefY0, OpeRefX0, OpeNbr0, E, OpeTarget0, OpeWeight0, OpeTgtMode0)

        OpeType0 = "CH_DIS%"
        OpeObj0 = 1.0R
        OpeRefY0 = -1.0R
        OpeRefX0 = 1.0R
        OpeNbr0 = 0
        E = 0
        OpeTarget0 = 0.0R
        OpeWeight0 = 1.0R
        OpeTgtMode0 = "LOB"
        AddOperand(OpeType0, OpeObj0, OpeRefY0, OpeRefX0, OpeNbr0, E, OpeTarget0, OpeWeight0, OpeTgtMode0)

        ' Only the mode changes here, so the second CH_DIS% element copies the first except that
        ' it uses "HIB" instead of "LOB". The pair adds both a lower-bound and an upper-bound
        ' element with the same settings.
        OpeTgtMode0 = "HIB"
        AddOperand(OpeType0, OpeObj0, OpeRefY0, OpeRefX0, OpeNbr0, E, OpeTarget0, OpeWeight0, OpeTgtMode0)

        ' The list window is hidden while OperandOut rewrites it and shown again afterwards, so
        ' the new elements appear in one refresh.
        OptimHyouji.Hide()
        OperandOut()
        OptimHyouji.Show()
    End Sub

    ''' <summary>
    ''' Loads one element into the editing controls so that it can be changed or deleted. MsgDisp
    ''' only decides whether error messages pop up. Focus still moves and the routine still exits on
    ''' an error for any MsgDisp value.
    ''' </summary>
    Private Sub EditingOperand(ByVal iNbr As Short, ByVal MsgDisp As Short)
        '---------------------------------------------------------------------------
        '   変更または削除対象の要素を読み込む
        '       iNbr         : 入力された要素番号
        '       MsgDisp      : 0... メッセージを表示しない, 1: メッセージを表示する
        '---------------------------------------------------------------------------

        Dim msg As String
        Dim jTarget As Short
        Dim typ As String
        Dim i, j, k As Double
        Dim Weight, Target As Double
        Dim TgtMode As String
        Dim s, E As Short
        Dim s1, s2 As Short
        Dim nbr As Double
        Dim jBase As Short = 0

        'オペランドケース
        If Noperand <= 0 Then
            If ComAnalysis.Language = "ENG" Then
                msg = "Not found the indicated elerment to change or delete."
            Else
                msg = "変更または削除対象の要素は見つかりません。"
            End If
            If MsgDisp = 1 Then MsgBox(msg, MsgBoxStyle.OkOnly, DEFINI.AppName)
            OpeNbrBox.Focus()
            Exit Sub
        End If

        ' The valid range is 1 to Noperand inclusive. For example, with Noperand = 10, iNbr = 0 or
        ' iNbr = 11 is rejected and iNbr = 10 is accepted.
        If iNbr < 1 Or Noperand < iNbr Then
            If ComAnalysis.Language = "ENG" Then
                msg = "Invalid element number." + CStr(iNbr)
            Else
                msg = "範囲外の要素番号 " + CStr(iNbr) + " が指定されました"
            End If
            If MsgDisp = 1 Then MsgBox(msg, MsgBoxStyle.OkOnly, DEFINI.AppName)
            OpeNbrBox.Focus()
            Exit Sub
        End If

        jTarget = iNbr

        ' Type codes are compared exactly, including trailing spaces that pad them to seven
        ' characters. For example, "SYSEFL " matches but "SYSEFL" would fall through to the Else
        ' branch.
        typ = OpeType(jTarget)

        j = OpeObj(jTarget)
        i = OpeRefY(jTarget)
        k = OpeRefX(jTarget)
        E = jsOpe(jTarget)
        s = jeOpe(jTarget)
        Target = OpeTarget(jTarget)
        TgtMode = OpeTgtMode(jTarget)
        Weight = OpeWeight(jTarget)
        nbr = OpeElmt(jTarget)

        jBase = 0

        ' Each recognized code selects a fixed combo index from 0 to 34. The order of
        ' OpeTypComboBox.Items must therefore match this table, or the wrong type would be shown.
        If typ = "SYSEFL " Then
            OpeTypComboBox.Text = OpeTypComboBox.Items(0)

        ElseIf typ = "SYSPOW " Then
            OpeTypComboBox.Text = OpeTypComboBox.Items(1)

        ElseIf typ = "SYSMAG " Then
            OpeTypComboBox.Text = OpeTypComboBox.Items(2)

        ElseIf typ = "SYSNAI " Then
            OpeTypComboBox.Text = OpeTypComboBox.Items(3)

        ElseIf typ = "SYSLEN " Then
            OpeTypComboBox.Text = OpeTypComboBox.Items(4)

        ElseIf typ = "SYSAC2 " Then
            OpeTypComboBox.Text = OpeTypComboBox.Items(5)

        ElseIf typ = "SYSAC3 " Then
            OpeTypComboBox.Text = OpeTypComboBox.Items(6)

        ElseIf typ = "SYSPAY " Then
            OpeTypComboBox.Text = OpeTypComboBox.Items(7)

        ElseIf typ = "SYSPCY " Then
            OpeTypComboBox.Text = OpeTypComboBox.Items(8)

        ElseIf typ = "SYSPAU " Then
            OpeTypComboBox.Text = OpeTypComboBox.Items(9)

        ElseIf typ = "SYSPCU " Then
            OpeTypComboBox.Text = OpeTypComboBox.Items(10)

        ElseIf typ = "CH_DIS%" Then
            jBase = 1
            OpeTypComboBox.Text = OpeTypComboBox.Items(11)

        ElseIf typ = "CH_LC2 " Then
            jBase = 1
            OpeTypComboBox.Text = OpeTypComboBox.Items(12)

        ElseIf typ = "CH_LC3 " Then
            jBase = 1
            OpeTypComboBox.Text = OpeTypComboBox.Items(13)

        ElseIf typ = "SPDRAD " Then
            jBase = 3
            OpeTypComboBox.Text = OpeTypComboBox.Items(14)

        ElseIf typ = "RAYLEN " Then
            jBase = 2
            OpeTypComboBox.Text = OpeTypComboBox.Items(15)

        ElseIf typ = "RAYCOY " Then
            jBase = 2
            OpeTypComboBox.Text = OpeTypComboBox.Items(16)

        ElseIf typ = "RAYCOX " Then
            jBase = 2
            OpeTypComboBox.Text = OpeTypComboBox.Items(17)

        ElseIf typ = "RAYTANY" Then
            jBase = 2
            OpeTypComboBox.Text = OpeTypComboBox.Items(18)

        ElseIf typ = "RAYTANX" Then
            jBase = 2
            OpeTypComboBox.Text = OpeTypComboBox.Items(19)

        ElseIf typ = "CH_ASM " Then
            jBase = 1
            OpeTypComboBox.Text = OpeTypComboBox.Items(20)

        ElseIf typ = "CH_ASS " Then
            jBase = 1
            OpeTypComboBox.Text = OpeTypComboBox.Items(21)

        ElseIf typ = "CH_ASZ " Then
            jBase = 1
            OpeTypComboBox.Text = OpeTypComboBox.Items(22)

        ElseIf typ = "CH_ASD " Then
            jBase = 1
            OpeTypComboBox.Text = OpeTypComboBox.Items(23)

        ElseIf typ = "RAYIANG" Then
            jBase = 2
            OpeTypComboBox.Text = OpeTypComboBox.Items(24)

        ElseIf typ = "RAYRANG" Then
            jBase = 2
            OpeTypComboBox.Text = OpeTypComboBox.Items(25)

        ElseIf typ = "RAY_DY " Then
            jBase = 2
            OpeTypComboBox.Text = OpeTypComboBox.Items(26)

        ElseIf typ = "RAY_DX " Then
            jBase = 2
            OpeTypComboBox.Text = OpeTypComboBox.Items(27)

        ElseIf typ = "RAY_DR " Then
            jBase = 2
            OpeTypComboBox.Text = OpeTypComboBox.Items(28)

        ElseIf typ = "RAYCODY" Then
            jBase = 2
            OpeTypComboBox.Text = OpeTypComboBox.Items(29)

        ElseIf typ = "YFANDY " Then
            jBase = 4
            OpeTypComboBox.Text = OpeTypComboBox.Items(30)

        ElseIf typ = "XFANDX " Then
            jBase = 4
            OpeTypComboBox.Text = OpeTypComboBox.Items(31)

        ElseIf typ = "YFANMAX" Then
            jBase = 4
            OpeTypComboBox.Text = OpeTypComboBox.Items(32)

        ElseIf typ = "XFANMAX" Then
            jBase = 4
            OpeTypComboBox.Text = OpeTypComboBox.Items(33)

        ElseIf typ = "ROBUST " Then
            jBase = 5
            OpeTypComboBox.Text = OpeTypComboBox.Items(34)

        Else
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Invalid 'Element Type'.", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("要素タイプが正しく選択されていません", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
            OpeTypComboBox.Focus()
            Exit Sub
        End If

        ' Runs after the type combo text is set and receives the element index, so it can arrange
        ' the display for the selected type.
        EditDispOnOpeTypCombo(jTarget)

        ' A mode outside TGT/HIB/LOB/DSP matches no branch, and the mode combo keeps its previous
        ' text.
        If TgtMode = "TGT" Then
            OpeTgtModeComboBox.Text = OpeTgtModeComboBox.Items(0)

        ElseIf TgtMode = "HIB" Then
            OpeTgtModeComboBox.Text = OpeTgtModeComboBox.Items(1)

        ElseIf TgtMode = "LOB" Then
            OpeTgtModeComboBox.Text = OpeTgtModeComboBox.Items(2)

        ElseIf TgtMode = "DSP" Then
            OpeTgtModeComboBox.Text = OpeTgtModeComboBox.Items(3)
        End If

        TgtMode = OpeTgtMode(jTarget)
        Target = OpeTarget(jTarget)
        ' Zero is tested first because Abs(0) < 0.00001 would otherwise send it to scientific
        ' format. Other values use scientific notation when their magnitude is at least 100000 or
        ' below 0.00001. For example, 250000 gives "2.500000E+05", 0.000002 gives "2.000000E-06"
        ' and 12.5 gives "12.500000".
        If Target = 0.0# Then
            OpeTargetBox.Text = VB6.Format(Target, "0.000000")
        ElseIf System.Math.Abs(Target) >= 100000.0# Or System.Math.Abs(Target) < 0.00001 Then
            OpeTargetBox.Text = VB6.Format(Target, "0.000000E+00")
        Else
            OpeTargetBox.Text = VB6.Format(Target, "0.000000")
        End If
        ' The "@" placeholders fill from the right, so the text is right-aligned in a 16-character
        ' field padded with leading spaces.
        OpeTargetBox.Text = VB6.Format(OpeTargetBox.Text, "@@@@@@@@@@@@@@@@")

        ' The weight is formatted with the same zero, magnitude and alignment rules as the target
        ' above.
        Weight = OpeWeight(jTarget)
        If Weight = 0.0# Then
            OpeWeightBox.Text = VB6.Format(Weight, "0.000000")
        ElseIf System.Math.Abs(Weight) >= 100000.0# Or System.Math.Abs(Weight) < 0.00001 Then
            OpeWeightBox.Text = VB6.Format(Weight, "0.000000E+00")
        Else
            OpeWeightBox.Text = VB6.Format(Weight, "0.000000")
        End If
        OpeWeightBox.Text = VB6.Format(OpeWeightBox.Text, "@@@@@@@@@@@@@@@@")

    End Sub

End Class
