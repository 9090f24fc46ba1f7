' Holds the optimizer's shared state: variable definitions, merit-function operand arrays with
' their Wk copies, object-value tables and result figures, along with the routines that read it.
' CreateOptimObjTable and CreateOptimChiefTable scan the operand list into tables of distinct
' object values, which IfoundOptimObj and JfoundOptimObj then search by exact match. VariabClip
' and OperandClip build fixed-width text reports. With a zero flag they copy the report to the
' clipboard and call VariabOut or OperandOut, which call back with flag 1 and draw the text on
' OptimHyouji.DrawP. OperandSave removes DSP operands from the live arrays and keeps the full list
' in the Wk arrays, and OperandRestore puts it back, so the two work as a pair. AbbeCoef picks the
' d-line or e-line wavelength set from the first analysis wavelength.
Option Explicit Off
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Math

''' <summary>
''' Every member is module-level state shared by all callers. Each loop here starts at index 1, so
''' element 0 of every array is left untouched.
''' </summary>
Module OptimizeCom
    'Optimization commom

    Public IoptimFlag As Short
    ''' <summary>
    ''' Report stage tested by the text builders. 1 adds the column header to the variable list. 2
    ''' makes OperandClip compute each OpeValue and OpeStartFmt. 3 makes it print the finished run's
    ''' summary from figures it does not compute.
    ''' </summary>
    Public IoptimState As Short
    Public MaxVariab As Short
    ''' <summary>
    ''' Number of rows VariabClip lists, read from index 1 of the definition arrays, which are sized
    ''' to index 120.
    ''' </summary>
    Public Nvariab As Short
    Public CInc As Double
    Public CRed As Double
    ''' <summary>
    ''' Executed iteration count, printed in both the DLS and the Simplex summaries of OperandClip.
    ''' </summary>
    Public ItsSave As Integer
    Public FinishMessage As String
    Public FinishStatus As Short
    Public VariabScope, Variabscope0 As Double
    Public CvScope, ThScope, ConicScope, CoefScope As Double
    Public AdScope, AeScope, AfScope, AgScope As Double
    Public N1scope, NVscope As Double
    Public Diff_Variab, Diff_Variab0 As Double
    Public Diff_Cv, Diff_Th, Diff_Conic, Diff_Coef As Double
    Public Diff_Ad, Diff_Ae, Diff_Af, Diff_Ag As Double
    Public Diff_N1, Diff_NV As Double
    Public MaxOperand As Short
    Public MaxOperandT As Short
    ''' <summary>
    ''' Live operand count used by every operand loop here. OperandSave lowers it to the non-DSP
    ''' count and OperandRestore sets it back from NoperandWk.
    ''' </summary>
    Public Noperand As Short
    ''' <summary>
    ''' Full operand count captured by OperandSave, before DSP entries are removed.
    ''' </summary>
    Public NoperandWk As Short
    Public NoperandReduced As Short
    ''' <summary>
    ''' OperandClip computes OpeStartFmt in stage 2 and reprints it as the initial FMT in stage 3.
    ''' OpeEndFmt is only read here, as the last FMT and as the share divisor in stage 3.
    ''' </summary>
    Public OpeStartFmt, OpeEndFmt As Double
    Public Esc0FMT, DlsFMT, EscFMT, EscLocalFMT, BestFMT As Double
    ''' <summary>
    ''' Appended to the stage-3 report when GEflag is 1, and drawn by OperandOut_GeOnTheWay instead
    ''' of the operand table.
    ''' </summary>
    Public GEmessage As String
    Public NmsFMT As Double
    ''' <summary>
    ''' Entry counts of FObjYtable and FObjY0table. Zero means empty, and the matching lookup then
    ''' returns 0 for any value.
    ''' </summary>
    Public NoptimObj, MoptimObj As Short
    ''' <summary>
    ''' Set to 1 when a scan meets a 21st distinct object value.
    ''' </summary>
    Public NoptimError, MoptimError As Short
    Public RNmax, RNmin, NVmax, NVmin As Double
    ''' <summary>
    ''' Wavelength set chosen by AbbeCoef (d or e), with the coefficients derived from it. The two
    ''' lines below hold the fixed d and e sets.
    ''' </summary>
    Public WaveF, Wave_de, WaveC, CoefF, CoefC As Double
    Public WaveFd, Waved, WaveCd, CoefFd, CoefCd As Double
    Public WaveFe, Wavee, WaveCe, CoefFe, CoefCe As Double
    ''' <summary>
    ''' VariabX(j) is refreshed by VariabClip from the lens data for variable j. These arrays reach
    ''' index 250, while the definition arrays stop at 120.
    ''' </summary>
    Public VariabX(250), VariabXL(250) As Double
    Public GeC(250), BestC(250) As Double

    Public Sub AbbeCoef()
        'FK, FC, wave coefficients
        'Trn.DfractionValueは関係なし
        Waved = 587.56 : WaveFd = 486.13 : WaveCd = 656.27 'd-Line
        ' CoefF = (λ − λF)/(λC − λF). For d: (587.56 − 486.13)/(656.27 − 486.13) = 101.43/170.14 ≈
        ' 0.5962, and CoefCd ≈ −68.71/170.14 ≈ −0.4038.
        CoefFd = (Waved - WaveFd) / (WaveCd - WaveFd)
        CoefCd = (Waved - WaveCd) / (WaveCd - WaveFd)
        Wavee = 546.6074 : WaveFe = 479.9914 : WaveCe = 643.85 'e-Line
        ' For e: 66.616/163.8586 ≈ 0.4065 and CoefCe ≈ −97.2426/163.8586 ≈ −0.5935.
        CoefFe = (Wavee - WaveFe) / (WaveCe - WaveFe)
        CoefCe = (Wavee - WaveCe) / (WaveCe - WaveFe)
        'OutputData() on the Refresh.vb also!!
        If Abs(ComAnalysis.WaveLen(1) - Wavee) <= 0.01 Then
            Wave_de = Wavee : WaveF = WaveFe : WaveC = WaveCe
        Else
            Wave_de = Waved : WaveF = WaveFd : WaveC = WaveCd
        End If
        ' For either set CoefF − CoefC reduces algebraically to (λC − λF)/(λC − λF) = 1.
        CoefF = (Wave_de - WaveF) / (WaveC - WaveF)
        CoefC = (Wave_de - WaveC) / (WaveC - WaveF)
    End Sub

    ''' <summary>
    ''' These two have no As clause, so they are declared as Object.
    ''' </summary>
    Public GlobalBestC(250), GlobalBestFMT
    Public NM_ItMaxDefault As Integer = 100 'by Simplex
    Public LM_ItMaxDefault As Integer = 30
    Public NM_ItMaxSave As Integer, LM_ItMaxSave As Integer

    ''' <summary>
    ''' Recognised codes are CV, TH, CC, AD, AE, AF, AG, N1 and NV. jVariab holds the surface index
    ''' VariabClip uses to read the matching lens array.
    ''' </summary>
    Public VariabType(120) As String
    Public VariabLo(120), VariabUp(120) As Double
    Public VariabLoT(120), VariabUpT(120) As Double
    Public VariabTemp(120), VariabDeriv(120), VariabDerivT(120) As Double
    Public jVariab(120) As Short
    ''' <summary>
    ''' Parallel arrays describing one merit-function element per index. Each Wk twin receives the
    ''' full list in OperandSave and feeds it back in OperandRestore.
    ''' </summary>
    Public OpeType(120), OpetypeWk(120) As String
    Public jsOpe(120), jsOpeWk(120) As Short
    Public jeOpe(120), jeOpeWk(120) As Short
    Public jOpe(120), jOpeWk(120) As Short
    ''' <summary>
    ''' Modes acted on here are DSP (listed but left out of the FMT), HIB, LOB and, otherwise, a
    ''' plain squared distance to target. An empty mode is rewritten to TGT when printed.
    ''' </summary>
    Public OpeTgtMode(120), OpeTgtModeWk(120) As String
    Public OpeTarget(120), OpeTargetWk(120) As Double
    Public OpeWeight(120), OpeWeightWk(120) As Double
    ''' <summary>
    ''' OpeObj is typed Object, so its comparisons with the Double tables below are late-bound.
    ''' </summary>
    Public OpeObj(120), OpeObjWk(120) As Object
    Public OpeRefY(120), OpeRefYWk(120) As Double
    Public OpeRefX(120), OpeRefXWk(120) As Double
    Public OpeElmt(120), OpeElmtWk(120) As Double
    Public OpeValue(120), OpeValueWk(120) As Double
    Public OpeWeightedValue(120), OpeWeightedValueWk(120) As Double
    ''' <summary>
    ''' Reset to 0 by CreateOptimObjTable.
    ''' </summary>
    Public NEsc As Short = 0
    Public WDlsFMT(30), WEscFMT(30), WEscLocalFMT(30) As Double
    ''' <summary>
    ''' Cleared for indices 1 to 20 by ResetOptimObjTable.
    ''' </summary>
    Public IsetFlag(20), JsetFlag(20) As Short
    ''' <summary>
    ''' FObjYtable is filled by CreateOptimObjTable and FObjY0table by CreateOptimChiefTable. Only
    ''' indices 1 to 20 are used.
    ''' </summary>
    Public FObjYtable(20), FObjY0table(20) As Double
    Public Y0Table(20), Y1Table(20), X1Table(20) As Double
    Public NWtable(20) As Short
    Public IERtable(20), IERStable(20), JERtable(20), JERStable(20) As Short
    Public PlaneYeCtTable(20), PlaneXeCtTable(20) As Double
    Public PLAstYTable(20), PLAstXTable(20), PLAstDTable(20), PLDistTable(20) As Double
    Public ChiefMemoryTable(20, 12) As Double
    Public ChiefRayTable(20, 104, 12) As Double
    Public PLcolorTable(5, 20), SAcolorTable(5, 20) As Double
    Public ChiefMemoryJ(12) As Object
    ''' <summary>
    ''' AbbeV(ii) is overwritten from Vabbe(ii) whenever VariabClip lists an NV variable on surface
    ''' ii.
    ''' </summary>
    Public AbbeV(104) As Double

    ''' <summary>
    ''' Collects the distinct object values of SYSAC and CH_ elements into FObjYtable(1..NoptimObj),
    ''' in order of first appearance. Duplicates are found by exact Double equality. Once 20 entries
    ''' exist, the next SYSAC or CH_ element with a new value shows a message, sets NoptimError to 1
    ''' and stops the scan.
    ''' </summary>
    Public Sub CreateOptimObjTable()
        'Copy FObjYtable(MoptimObj) for Merit Function Y
        NEsc = 0
        NoptimObj = 0
        NoptimError = 0
        ' With no operands both counts stay zero, so IfoundOptimObj returns 0 for every value.
        If Noperand <= 0 Then Exit Sub
        Dim ii, io As Short
        Dim Moji1, Moji2 As String
        ' Example: CH_ at 1.0, SYSAC, CH_ at 1.0, CH_ at 0.5 gives the table 1.0, 0.0, 0.5 with
        ' NoptimObj = 3. The repeated 1.0 jumps to JumpAddTable without adding an entry.
        For ii = 1 To Noperand
            Moji1 = Mid(OpeType(ii), 1, 3)
            Moji2 = Mid(OpeType(ii), 1, 5)
            ' Writing 0 into the shared OpeObj makes every SYSAC operand map to one table entry of
            ' value 0. Later lookups for SYSAC must therefore search 0.
            If Moji2 = "SYSAC" Then OpeObj(ii) = 0.0#
            If Moji2 = "SYSAC" Or Moji1 = "CH_" Then
                If NoptimObj = 0 Then
                    NoptimObj = 1
                    FObjYtable(NoptimObj) = OpeObj(ii)
                Else
                    For io = 1 To NoptimObj
                        ' The GoTo skips the append when the value is already present. Matching is
                        ' exact, so 0.1 and 0.1000000001 are stored as two entries.
                        If OpeObj(ii) = FObjYtable(io) Then GoTo JumpAddTable
                    Next io
                    If NoptimObj >= 20 Then
                        If ComAnalysis.Language = "ENG" Then
                            MsgBox("Too many object points.（Max20)")
                        Else
                            MsgBox("最適化で使われる物点数が多すぎます（Max20)")
                        End If
                        NoptimError = 1
                        Exit Sub
                    End If
                    NoptimObj = NoptimObj + 1
                    FObjYtable(NoptimObj) = OpeObj(ii)
                End If
            End If
JumpAddTable:
        Next ii
        For ii = 1 To NoptimObj
        Next ii
    End Sub

    Public Sub ResetOptimObjTable()
        '最適化グラフを描く前に実行
        Dim ii As Short
        For ii = 1 To 20
            IsetFlag(ii) = 0 : JsetFlag(ii) = 0
        Next ii
    End Sub

    ''' <summary>
    ''' Linear search returning the 1-based position of the first exact match in FObjYtable, or 0
    ''' when absent or when the table is empty. It depends on CreateOptimObjTable having run since
    ''' the operands last changed. The ByRef argument is only read.
    ''' </summary>
    Public Function IfoundOptimObj(ByRef SearchObj As Double) As Short
        'read OpeEwL Y-Field Index (Must be SYSAC and RAYCH_Y.)
        Dim ii As Short
        IfoundOptimObj = 0 'Index
        If NoptimObj <= 0 Then Exit Function
        For ii = 1 To NoptimObj
            If SearchObj = FObjYtable(ii) Then
                IfoundOptimObj = ii
                Exit Function
            End If
        Next ii
    End Function

    ''' <summary>
    ''' Same scan as CreateOptimObjTable, over operands whose type starts with RAY, YFAN, XFAN or
    ''' SPD, storing into FObjY0table. The 3-character test makes any RAY type count. OpeObj is not
    ''' modified here. On a 21st distinct value it shows the message, sets MoptimError to 1 and
    ''' leaves the loop with the first 20 entries kept.
    ''' </summary>
    Public Sub CreateOptimChiefTable()
        'Copy FObjY0table(MoptimObj) for Merit Function arbitrary
        Dim jo As Short
        MoptimObj = 0
        MoptimError = 0
        If Noperand <= 0 Then Exit Sub
        Dim Moji1, Moji2, Moji3 As String
        For jj As Short = 1 To Noperand
            Moji1 = Mid(OpeType(jj), 1, 3)
            Moji2 = Mid(OpeType(jj), 1, 4)
            Moji3 = Mid(OpeType(jj), 1, 5)
            If Moji1 = "RAY" Or Moji2 = "YFAN" Or Moji2 = "XFAN" Or Moji1 = "SPD" Then
                If MoptimObj = 0 Then
                    MoptimObj = 1
                    FObjY0table(MoptimObj) = OpeObj(jj)
                Else
                    'Search same object Y
                    For jo = 1 To MoptimObj
                        If OpeObj(jj) = FObjY0table(jo) Then GoTo JumpAddTable
                    Next jo
                    If MoptimObj >= 20 Then
                        If ComAnalysis.Language = "ENG" Then
                            MsgBox("Too many object points.（Max20)")
                        Else
                            MsgBox("最適化で使われる物点数が多すぎます（Max20)")
                        End If
                        MoptimError = 1
                        Exit For
                    End If
                    MoptimObj = MoptimObj + 1
                    FObjY0table(MoptimObj) = OpeObj(jj)
                End If
            End If
JumpAddTable:
        Next jj
    End Sub

    ''' <summary>
    ''' Mirror of IfoundOptimObj over FObjY0table. It returns the first exact match's index, or 0.
    ''' </summary>
    Public Function JfoundOptimObj(ByRef SearchYObj As Double) As Short
        'read OpeEwL Y0-Field Index (Only RAYCH_Y.)  Arbitrary field OK!
        Dim jj As Short
        JfoundOptimObj = 0 'Index
        If MoptimObj <= 0 Then Exit Function
        For jj = 1 To MoptimObj
            If SearchYObj = FObjY0table(jj) Then
                JfoundOptimObj = jj
                Exit Function
            End If
        Next jj
    End Function

    ''' <summary>
    ''' Builds the variable report into Moji: lens header, variable count, an optional column
    ''' header, then one row per variable with number, surface, type, lower bound, upper bound and
    ''' current value. With WindowOutFlag 0 the report also goes to the clipboard and the window is
    ''' redrawn. Otherwise only the text is returned, and the caller resets the wait cursor. As a
    ''' side effect it refreshes VariabX and, for NV, AbbeV.
    ''' </summary>
    Public Sub VariabClip(ByRef Moji As String, ByRef WindowOutFlag As Integer)
        '変数クリップ
        Dim Mojiheadder, Moji1 As String
        Dim j As Short
        Dim R As Double
        Dim ii As Short

        Cursor.Current = Cursors.WaitCursor
        Moji = DEFINI.LensHeadder & ControlChars.CrLf & ControlChars.CrLf
        If ComAnalysis.Language = "ENG" Then
            Mojiheadder = "Number of Variables = "
        Else
            Mojiheadder = "変数の数 = "
        End If
        Moji = Moji & Mojiheadder & Nvariab.ToString("0") & ControlChars.CrLf
        ' With no variables the report is the header and the count line only.
        If Nvariab <= 0 Then
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        Moji = Moji & "  No."
        ' Column titles are added only in stage 1, but the rows below are written in every stage.
        If IoptimState = 1 Then
            If ComAnalysis.Language = "ENG" Then
                Mojiheadder = "   Srf" : Moji = Moji & Mojiheadder
                Mojiheadder = " Variab Type" : Moji = Moji & Mojiheadder
                Mojiheadder = "        Min" : Moji = Moji & Mojiheadder
                Mojiheadder = "             Max" : Moji = Moji & Mojiheadder
                Mojiheadder = "           Value" : Moji = Moji & Mojiheadder
            Else
                Mojiheadder = "面番号" : Moji = Moji & Mojiheadder
                Mojiheadder = "  変数タイプ" : Moji = Moji & Mojiheadder
                Mojiheadder = "     下限値" : Moji = Moji & Mojiheadder
                Mojiheadder = "          上限値" : Moji = Moji & Mojiheadder
                Mojiheadder = "          現在値" : Moji = Moji & Mojiheadder
            End If
        End If
        Moji = Moji & ControlChars.CrLf

        For j = 1 To Nvariab
            ' A format of five @ signs right-aligns the text in five characters, so 7 becomes "
            ' 7". The 16-character versions below align the number columns the same way.
            Mojiheadder = VB6.Format(j, "####0")
            Mojiheadder = VB6.Format(Mojiheadder, "@@@@@")
            Moji = Moji & Mojiheadder
            Mojiheadder = VB6.Format(jVariab(j), "####0")
            Mojiheadder = VB6.Format(Mojiheadder, "@@@@@")
            Moji = Moji & Mojiheadder
            Mojiheadder = "      " & VariabType(j)
            Moji = Moji & Mojiheadder

            R = VariabLo(j)
            ' For N1 and NV a negative bound is shown as the magnitude of the other bound. With Lo
            ' = −1.8 and Up = −1.5, the lower column shows 1.5 and the upper column shows 1.8.
            If VariabType(j) = "N1" Or VariabType(j) = "NV" Then
                If R < 0 Then R = Abs(VariabUp(j))
            End If
            If R = 0.0# Then
                Mojiheadder = VB6.Format(R, "#########0.00000")
            Else
                ' Magnitudes of at least 100000 or at most 0.00001 switch to exponent form: 250000
                ' prints as 2.50000E+05, while 12.5 prints as 12.50000. Zero is tested first so it
                ' never takes the exponent path.
                If Abs(R) >= 100000.0# Or Abs(R) <= 0.00001 Then
                    Mojiheadder = VB6.Format(R, "0.00000E+00")
                Else
                    Mojiheadder = VB6.Format(R, "#########0.00000")
                End If
            End If
            Mojiheadder = VB6.Format(Mojiheadder, "@@@@@@@@@@@@@@@@")
            Moji = Moji & Mojiheadder

            R = VariabUp(j)
            If VariabType(j) = "N1" Or VariabType(j) = "NV" Then
                If R <= 0 Then R = Abs(VariabLo(j))
            End If
            If R = 0.0# Then
                Mojiheadder = VB6.Format(R, "#########0.00000")
            Else
                If Abs(R) >= 100000.0# Or Abs(R) <= 0.00001 Then
                    Mojiheadder = VB6.Format(R, "0.00000E+00")
                Else
                    Mojiheadder = VB6.Format(R, "#########0.00000")
                End If
            End If
            Mojiheadder = VB6.Format(Mojiheadder, "@@@@@@@@@@@@@@@@")
            Moji = Moji & Mojiheadder

            ' Reads the live value for the variable's type and surface into VariabX(j). A type
            ' outside this list leaves VariabX(j) as it was.
            If VariabType(j) = "CV" Then
                ii = jVariab(j) : VariabX(j) = cv(ii)
            ElseIf VariabType(j) = "TH" Then
                ii = jVariab(j) : VariabX(j) = Th(ii)
            ElseIf VariabType(j) = "CC" Then
                ii = jVariab(j) : VariabX(j) = Conic(ii)
            ElseIf VariabType(j) = "AD" Then
                ii = jVariab(j) : VariabX(j) = ASPV(ii, 1)
            ElseIf VariabType(j) = "AE" Then
                ii = jVariab(j) : VariabX(j) = ASPV(ii, 2)
            ElseIf VariabType(j) = "AF" Then
                ii = jVariab(j) : VariabX(j) = ASPV(ii, 3)
            ElseIf VariabType(j) = "AG" Then
                ii = jVariab(j) : VariabX(j) = ASPV(ii, 4)
            ElseIf VariabType(j) = "N1" Then
                ii = jVariab(j) : VariabX(j) = Rn(ii, 1)
            ElseIf VariabType(j) = "NV" Then
                ii = jVariab(j) : AbbeV(ii) = Vabbe(ii) : VariabX(j) = AbbeV(ii)
            End If
            R = VariabX(j)
            ' N1 and NV values are shown as magnitudes, matching the bound columns.
            If VariabType(j) = "N1" Or VariabType(j) = "NV" Then R = Abs(R)
            If R = 0.0# Then
                Mojiheadder = VB6.Format(R, "#########0.00000")
            Else
                If Abs(R) >= 100000.0# Or Abs(R) <= 0.00001 Then
                    Mojiheadder = VB6.Format(R, "0.00000E+00")
                Else
                    Mojiheadder = VB6.Format(R, "#########0.00000")
                End If
            End If
            Mojiheadder = VB6.Format(Mojiheadder, "@@@@@@@@@@@@@@@@")
            Moji = Moji & Mojiheadder & ControlChars.CrLf
        Next j
        ' VariabOut calls back with flag 1, so the redraw does not copy to the clipboard again.
        If WindowOutFlag = 0 Then
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(Moji)
            Cursor.Current = Cursors.Default
            If ComAnalysis.Language = "ENG" Then
                Moji1 = "Copied to clipboard" & ControlChars.CrLf
            Else
                Moji1 = "クリップボードに表示内容をコピーしました。" & ControlChars.CrLf
            End If
            MsgBox(Moji1, , AppName)
            VariabOut() 'Grirete画面表示
            Exit Sub
        End If
    End Sub



    ''' <summary>
    ''' Draws the variable report on OptimHyouji.DrawP. It sizes the surface from a measured
    ''' reference string, then fetches the text through VariabClip with flag 1 and draws it in one
    ''' DrawString call. Errors after the On Error line show a message and release the font and
    ''' brush.
    ''' </summary>
    Public Sub VariabOut()
        'Optimモード　変数表示
        Dim R, dY, YY As Double
        Dim Y, XP, YP As Single
        Dim Moji As String
        Dim Graphics1 As Graphics = AutoRedraw(OptimHyouji.DrawP)
        Dim Font1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Brush1 As New SolidBrush(Color.Black)
        Dim SizeF1 As SizeF
        Dim ii As Short
        Graphics1.Clear(Color.White)
        On Error GoTo ErrorJump
        Cursor.Current = Cursors.WaitCursor

        ' A 30-digit string is measured to get one line's width and height in the chosen font.
        Moji = "123456789012345678901234567890"
        SizeF1 = Graphics1.MeasureString(Moji, Font1)
        dY = SizeF1.Width : Y = SizeF1.Height
        YY = YY + (Y * 1.05)
        ' Example: a line height of 16 gives YY = 16.8, so 10 variables need 16.8 × 12 = 201.6.
        ' The width rule needs six reference widths. Either dimension only ever grows, never
        ' shrinks.
        R = YY * (Nvariab * 1.2)
        If R >= OptimHyouji.DrawP.Height Then
            OptimHyouji.DrawP.Height = R
        End If
        R = dY * 5 * 1.2
        If R >= OptimHyouji.DrawP.Width Then
            OptimHyouji.DrawP.Width = R
        End If
        '描画
        ii = 1 : VariabClip(Moji, ii)
        XP = 0 : YP = Y * 0.5
        Graphics1.DrawString(Moji, Font1, Brushes.Black, XP, YP)
        Font1.Dispose() : Brush1.Dispose()

        Cursor.Current = Cursors.Default
        Exit Sub

ErrorJump:
        Cursor.Current = Cursors.Default
        If ComAnalysis.Language = "ENG" Then
            MsgBox("Unexepected Error -- VariabOut", , AppName)
        Else
            MsgBox("予期しないエラーが発生しました--VariabOut", , AppName)
        End If
        Font1.Dispose() : Brush1.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the merit-function report into Moji. In stage 2 it first computes each OpeValue and
    ''' the RMS figure OpeStartFmt. In stage 3 it prints the run summary for the GE and DLS flag
    ''' combination. It then lists one row per operand with a share column, adds the robust and GE
    ''' messages, and with WindowOutFlag 0 copies the text and redraws.
    ''' </summary>
    Public Sub OperandClip(ByRef Moji As String, ByRef WindowOutFlag As Integer)
        'Element RL Listによる計算結果について
        Dim Moji1, Moji11, Moji22, Moji5 As String
        Dim ii As Short
        Dim jj As Short = 0
        Dim R As Double
        Dim RDivez As Double
        Dim EqtnTitle As String = ""

        ' Moji is reset only in stages 2 and 3. In any other stage the report is appended to the
        ' text the caller passed in.
        If IoptimState = 2 Then
            Moji = DEFINI.LensHeadder
        ElseIf IoptimState = 3 Then
            Moji = DEFINI.LensHeadder
        End If

        On Error GoTo ErrorJump
        Cursor.Current = Cursors.WaitCursor

        Moji = Moji & ControlChars.CrLf

        'RMS
        If IoptimState = 2 Then
            If ComAnalysis.Language = "ENG" Then
                EqtnTitle = "Number of Elements = "
            Else
                EqtnTitle = "要素数 = "
            End If
            Moji = Moji & EqtnTitle & Noperand.ToString("0") & ControlChars.CrLf

            OpeStartFmt = 0.0#

            ' Example: operands TGT (target 2, weight 4, value 2.5), DSP, and one more
            ' contributing 3.0. The sum is 0.25 × 4 + 3.0 = 4.0, jj = 1, so FMT = sqrt(4/2) ≈
            ' 1.414.
            If Noperand > 0 Then
                OpeStartFmt = 0.0#
                For ii = 1 To Noperand
                    If OpeTgtMode(ii) = "DSP" Then
                        jj = jj + 1 : OpeValue(ii) = 0.0#
                    Else
                        ' A value at or above 1e15 contributes a fixed 1e15 and is not squared.
                        If OpeElmt(ii) >= 1.0E+15 Then
                            OpeValue(ii) = 1.0E+15
                        Else
                            ' HIB contributes nothing while the value is at or below target. LOB
                            ' contributes nothing while it is at or above target. Past that side,
                            ' both fall through to the squared weighted distance.
                            If OpeTgtMode(ii) = "HIB" And OpeElmt(ii) <= OpeTarget(ii) Then
                                OpeValue(ii) = 0
                            Else
                                If OpeTgtMode(ii) = "LOB" And OpeTarget(ii) <= OpeElmt(ii) Then
                                    OpeValue(ii) = 0
                                Else
                                    OpeValue(ii) = (OpeElmt(ii) - OpeTarget(ii)) ^ 2 * OpeWeight(ii)
                                End If
                            End If
                        End If
                    End If
                    OpeStartFmt = OpeStartFmt + OpeValue(ii)
                Next ii

                R = OpeStartFmt
                ' DSP entries are left out of the divisor. If every operand is DSP, OpeStartFmt
                ' keeps the sum, which is 0.
                If Noperand > jj Then OpeStartFmt = Sqrt(R / (Noperand - jj))
            End If

            If ComAnalysis.Language = "ENG" Then
                Moji = Moji & "FMT(Figure of Merit function) = " & OpeStartFmt.ToString("0.0000E+00") & ControlChars.CrLf & ControlChars.CrLf
            Else
                Moji = Moji & "評価関数値 FMT(Figure of Merit function) = " & OpeStartFmt.ToString("0.0000E+00") & ControlChars.CrLf & ControlChars.CrLf
            End If
        ElseIf IoptimState = 3 Then
            ' Stage 3 does not recompute contributions. It only zeroes and counts DSP entries, and
            ' the other OpeValue entries are whatever was last stored in them.
            For ii = 1 To Noperand
                If OpeTgtMode(ii) = "DSP" Then
                    jj = jj + 1 : OpeValue(ii) = 0.0#
                End If
            Next ii

            '2013/2/28
            If ComAnalysis.Language = "ENG" Then
                EqtnTitle = "Number of elements = "
            Else
                EqtnTitle = "要素数 = "
            End If
            Moji = Moji & EqtnTitle & Noperand.ToString("0") & ControlChars.CrLf

            If ComAnalysis.Language = "ENG" Then
                ' The initial figure is the OpeStartFmt left by an earlier stage-2 pass.
                EqtnTitle = "Initial FMT = " & OpeStartFmt.ToString("0.0000E+00")
            Else
                EqtnTitle = "初期評価関数値 FMT = " & OpeStartFmt.ToString("0.0000E+00")
            End If
            Moji = Moji & EqtnTitle & ControlChars.CrLf

            'GE
            If ComAnalysis.GEflag = 1 And ComAnalysis.DLSflag = 1 Then
                'GE + DLS
                If ComAnalysis.Language = "ENG" Then
                    Moji = Moji & "  Max nbr of DLS iters = " & ComAnalysis.DlsIterMaxV.ToString("0")
                    Moji = Moji & "  Executed nbr of DLS iters = " & ItsSave.ToString("0")
                    Moji = Moji & ControlChars.CrLf
                    Moji = Moji & "  Initial DF = " & ComAnalysis.DampIniV.ToString("0.0000E+00")
                    '2012/2/29
                    Moji = Moji & "  Scaling factor = " & ComAnalysis.DampScaleV.ToString("0.0000E+00")
                    '2013/2/25
                    Moji = Moji & "  DF scaling controller = " & ComAnalysis.DlsMuval.ToString("0.0000E+00")
                    ' DlsFMT, ItsSave and the DLS settings are only read here.
                    EqtnTitle = "DLS solution FMT = " & DlsFMT.ToString("0.0000E+00")
                Else
                    Moji = Moji & "  DLS逐次近似の最大回数 = " & ComAnalysis.DlsIterMaxV.ToString("0")
                    Moji = Moji & "  DLS逐次近似の実行回数 = " & ItsSave.ToString("0")
                    Moji = Moji & ControlChars.CrLf
                    Moji = Moji & "  初期DF = " & ComAnalysis.DampIniV.ToString("0.0000E+00")
                    '2012/2/29
                    Moji = Moji & "  スケールファクタ = " & ComAnalysis.DampScaleV.ToString("0.0000E+00")
                    '2013/2/25
                    Moji = Moji & "  DFスケーリングの制御値 = " & ComAnalysis.DlsMuval.ToString("0.0000E+00")
                    EqtnTitle = "DLS局所解評価関数値 FMT = " & DlsFMT.ToString("0.0000E+00")
                End If
                Moji = Moji & ControlChars.CrLf & EqtnTitle & ControlChars.CrLf
            ElseIf ComAnalysis.GEflag = 1 And ComAnalysis.DLSflag = 0 Then
                'GE + Simplex
                If ComAnalysis.Language = "ENG" Then
                    EqtnTitle = "Simplex local solution FMT = " & NmsFMT.ToString("0.0000E+00")
                Else
                    EqtnTitle = "Simplex局所解評価関数値 FMT = " & NmsFMT.ToString("0.0000E+00")
                End If
                Moji = Moji & EqtnTitle & ControlChars.CrLf
            End If
            'DLS
            If ComAnalysis.DLSflag = 1 And ComAnalysis.GEflag = 0 Then
                'DLS
                If ComAnalysis.Language = "ENG" Then
                    Moji = Moji & "  Max nbr of DLS iters = " & ComAnalysis.DlsIterMaxV.ToString("0")
                    Moji = Moji & "  Executed nbr of DLS iters = " & ItsSave.ToString("0")
                    Moji = Moji & ControlChars.CrLf
                    Moji = Moji & "  Initial DF = " & ComAnalysis.DampIniV.ToString("0.0000E+00")
                    Moji = Moji & "  Scaling factor = " & ComAnalysis.DampScaleV.ToString("0.0000E+00")
                    '2013/2/25
                    Moji = Moji & "  DF scaling controller = " & ComAnalysis.DlsMuval.ToString("0.0000E+00")
                    Moji = Moji & "  Last DF = " & ComAnalysis.DampEndV.ToString("0.0000E+00")
                Else
                    Moji = Moji & "  DLS逐次近似の最大回数 = " & ComAnalysis.DlsIterMaxV.ToString("0")
                    Moji = Moji & "  DLS逐次近似の実行回数 = " & ItsSave.ToString("0")
                    Moji = Moji & ControlChars.CrLf
                    Moji = Moji & "  初期DF = " & ComAnalysis.DampIniV.ToString("0.0000E+00")
                    Moji = Moji & "  スケールファクタ = " & ComAnalysis.DampScaleV.ToString("0.0000E+00")
                    '2013/2/25
                    Moji = Moji & "  DFスケーリングの制御値 = " & ComAnalysis.DlsMuval.ToString("0.0000E+00")
                    Moji = Moji & "  終了時DF = " & ComAnalysis.DampEndV.ToString("0.0000E+00")
                End If
                Moji = Moji & ControlChars.CrLf
            ElseIf ComAnalysis.DLSflag = 0 And ComAnalysis.GEflag = 0 Then
                'Simplex
                If ComAnalysis.Language = "ENG" Then
                    Moji = Moji & "      Number of Simplex iterations = " & ItsSave.ToString("0") & ControlChars.CrLf
                Else
                    Moji = Moji & "      Simplex逐次近似の回数 = " & ItsSave.ToString("0") & ControlChars.CrLf
                End If
            End If
            ' Printed for every flag combination.
            If ComAnalysis.Language = "ENG" Then
                EqtnTitle = "Last FMT = " & OpeEndFmt.ToString("0.0000E+00")
            Else
                EqtnTitle = "終了評価関数値 = " & OpeEndFmt.ToString("0.0000E+00")
            End If
            Moji = Moji & EqtnTitle & ControlChars.CrLf & ControlChars.CrLf
        End If

        ' The summary is kept even with no operands, but the element table is skipped.
        If Noperand <= 0 Then
            Cursor.Current = Cursors.Default
            Exit Sub
        End If

        '2013/2/28
        If ComAnalysis.Language = "ENG" Then
            Moji = Moji & "Elements of Merit function" & ControlChars.CrLf
            Moji = Moji & "  No."
            Moji = Moji & "  Type"
            ' The fraction column is labelled as an angle only when RayAiming is 1 and the
            ' magnitude of Th(0) is at least 1e8.
            If ComAnalysis.RayAiming = 1 And Abs(DEFINI.Th(0)) >= 100000000.0# Then
                Moji = Moji & "   Frac Ang"
            Else
                Moji = Moji & "   Frac Obj"
            End If
            Moji = Moji & "　Ray coord"
            Moji = Moji & "  Ray coord"
            Moji = Moji & "   WV"
            Moji = Moji & "    i "
            Moji = Moji & "   j"
            Moji = Moji & " Target t"
            Moji = Moji & "  Value v"
            Moji = Moji & "   Weight"
            Moji = Moji & "   Mode"
            Moji = Moji & " (v-t)^2"
            Moji = Moji & "   Share%" & ControlChars.CrLf
        Else
            Moji = Moji & "評価関数の構成" & ControlChars.CrLf
            Moji = Moji & "  No."
            Moji = Moji & "  ﾀｲﾌﾟ"
            If ComAnalysis.RayAiming = 1 And Abs(DEFINI.Th(0)) >= 100000000.0# Then
                Moji = Moji & "  視野角比"
            Else
                Moji = Moji & "  物体高比"
            End If
            Moji = Moji & "　 光線座標"
            Moji = Moji & "   光線座標"
            Moji = Moji & "    WV"
            Moji = Moji & "    i "
            Moji = Moji & "   j "
            Moji = Moji & " 目標値t"
            Moji = Moji & "  現在値v"
            Moji = Moji & "     荷重"
            Moji = Moji & " モード"
            Moji = Moji & " (v-t)^2"
            Moji = Moji & "  分担率%" & ControlChars.CrLf
        End If
        For ii = 1 To Noperand
            Moji1 = VB6.Format(ii, "0")
            Moji1 = VB6.Format(Moji1, "@@@@@")
            Moji = Moji & Moji1 & " "
            Moji1 = OpeType(ii)
            ' LSet pads or cuts the type to 7 characters, matching the 7-character codes such as
            ' "SYSLEN " compared below.
            Moji1 = VB.LSet(Moji1, 7)
            Moji = Moji & Moji1
            ' Characters 1–3 give the family and characters 4–6 the subtype, which decide which
            ' optional columns are filled.
            Moji11 = Mid(OpeType(ii), 1, 3)
            Moji22 = Mid(OpeType(ii), 4, 3)

            ' The object column is filled only for RAY, CH_, SPD, YFA and XFA types. Other types
            ' show a dash.
            If Moji11 = "RAY" Or Moji11 = "CH_" Or Moji11 = "SPD" Or Moji11 = "YFA" Or Moji11 = "XFA" Then
                R = OpeObj(ii)
                If R = 0.0# Then
                    Moji1 = VB6.Format(R, "0.000")
                Else
                    If Abs(R) >= 1000.0# Or Abs(R) <= 0.001 Then
                        Moji1 = VB6.Format(R, "0.00E+00")
                    Else
                        Moji1 = VB6.Format(R, "0.000")
                    End If
                End If
            Else
                Moji1 = "     - "
            End If
            Moji1 = VB6.Format(Moji1, "@@@@@@@@@")
            Moji = Moji & Moji1

            '2014/6/12
            If Moji11 = "RAY" And (Moji22 = "LEN" Or Moji22 = "COY" Or Moji22 = "COX" Or Moji22 = "TAN" Or Moji22 = "IAN" Or Moji22 = "RAN" Or Moji22 = "_DY" Or Moji22 = "_DX" Or Moji22 = "_DR" Or Moji22 = "COD") Or Moji11 = "YFA" Or Moji11 = "XFA" Then
                R = OpeRefY(ii)
                If R = 0.0# Then
                    Moji1 = VB6.Format(R, "0.000")
                Else
                    If Abs(R) >= 1000.0# Or Abs(R) <= 0.001 Then
                        Moji1 = VB6.Format(R, "0.00E+00")
                    Else
                        Moji1 = VB6.Format(R, "0.000")
                    End If
                End If
                ' Fan types label the two reference columns as lower and upper limits, YL/YU or
                ' XL/XU. RAY types label them Y and X.
                If Moji11 = "YFA" Then
                    Moji1 = "YL " & Moji1
                Else
                    If Moji11 = "XFA" Then
                        Moji1 = "XL " & Moji1
                    Else
                        Moji1 = "Y " & Moji1
                    End If
                End If
            Else
                Moji1 = " - "
            End If
            Moji1 = VB6.Format(Moji1, "@@@@@@@@@@@")
            Moji = Moji & Moji1

            '2014/6/12
            If Moji11 = "RAY" And (Moji22 = "LEN" Or Moji22 = "COY" Or Moji22 = "COX" Or Moji22 = "TAN" Or Moji22 = "IAN" Or Moji22 = "RAN" Or Moji22 = "_DY" Or Moji22 = "_DX" Or Moji22 = "_DR" Or Moji22 = "COD") Or Moji11 = "YFA" Or Moji11 = "XFA" Then
                R = OpeRefX(ii)
                If R = 0.0# Then
                    Moji1 = VB6.Format(R, "0.000")
                Else
                    If Abs(R) >= 1000.0# Or Abs(R) <= 0.001 Then
                        Moji1 = VB6.Format(R, "0.00E+00")
                    Else
                        Moji1 = VB6.Format(R, "0.000")
                    End If
                End If
                If Moji11 = "YFA" Then
                    Moji1 = "YU " & Moji1
                Else
                    If Moji11 = "XFA" Then
                        Moji1 = "XU " & Moji1
                    Else
                        Moji1 = "X " & Moji1
                    End If
                End If
            Else
                Moji1 = " - "
            End If
            Moji1 = VB6.Format(Moji1, "@@@@@@@@@@@")
            Moji = Moji & Moji1

            '2014/6/26
            If OpeType(ii) = "SPDRAD " Or OpeType(ii) = "YFANDY " Or OpeType(ii) = "XFANDX " Or OpeType(ii) = "YFANDYA" Or OpeType(ii) = "XFANDXA" Or OpeType(ii) = "YFANMAX" Or OpeType(ii) = "XFANMAX" Then
                Moji1 = VB6.Format(jsOpe(ii), "##0")
            Else
                Moji1 = " -"
            End If
            Moji1 = VB6.Format(Moji1, "@@@@@")
            Moji = Moji & Moji1

            If OpeType(ii) = "SYSLEN " Or OpeType(ii) = "RAYLEN " Or OpeType(ii) = "SYSPAY " Or OpeType(ii) = "SYSPCY " Or OpeType(ii) = "SYSPAU " Or OpeType(ii) = "SYSPCU " Or OpeType(ii) = "RAYCOY " Or OpeType(ii) = "RAYCOX " Or OpeType(ii) = "RAYCODY" Or OpeType(ii) = "RAYTANY" Or OpeType(ii) = "RAYTANX" Or OpeType(ii) = "RAYIANG" Or OpeType(ii) = "RAYRANG" Then
                Moji1 = VB6.Format(jsOpe(ii), "##0")
            Else
                Moji1 = " -"
            End If
            Moji1 = VB6.Format(Moji1, "@@@@@")
            Moji = Moji & Moji1

            If OpeType(ii) = "SYSLEN " Then
                Moji1 = VB6.Format(jeOpe(ii), "##0")
            Else
                If OpeType(ii) = "SPDRAD " Or OpeType(ii) = "YFANDY " Or OpeType(ii) = "XFANDX " Or OpeType(ii) = "YFANDYA" Or OpeType(ii) = "XFANDXA" Or OpeType(ii) = "YFANMAX" Or OpeType(ii) = "XFANMAX" Then
                    Moji1 = VB6.Format(jeOpe(ii), "##0")
                Else
                    Moji1 = " -"
                End If
            End If
            Moji1 = VB6.Format(Moji1, "@@@@@")
            Moji = Moji & Moji1

            R = OpeTarget(ii)
            If R = 0.0# Then
                Moji1 = VB6.Format(R, "0.000")
            Else
                If Abs(R) >= 1000.0# Or Abs(R) <= 0.001 Then
                    Moji1 = VB6.Format(R, "0.00E+00")
                Else
                    Moji1 = VB6.Format(R, "0.000")
                End If
            End If
            Moji1 = VB6.Format(Moji1, "@@@@@@@@@")
            Moji = Moji & Moji1

            R = OpeElmt(ii)
            If R = 0.0# Then
                Moji1 = VB6.Format(R, "0.000")
            Else
                If Abs(R) >= 1000.0# Or Abs(R) <= 0.001 Then
                    Moji1 = VB6.Format(R, "0.00E+00")
                Else
                    Moji1 = VB6.Format(R, "0.000")
                End If
            End If
            Moji1 = VB6.Format(Moji1, "@@@@@@@@@")
            Moji = Moji & Moji1

            R = OpeWeight(ii)
            '2013/10/15
            If OpeTgtMode(ii) = "DSP" Then
                Moji1 = "   xxxx "
            Else
                If R = 0.0# Then
                    Moji1 = VB6.Format(R, "0.000")
                Else
                    If Abs(R) >= 1000.0# Or Abs(R) <= 0.001 Then
                        Moji1 = VB6.Format(R, "0.00E+00")
                    Else
                        Moji1 = VB6.Format(R, "0.000")
                    End If
                End If
            End If
            Moji1 = VB6.Format(Moji1, "@@@@@@@@@")
            Moji = Moji & Moji1

            '2013/10/15
            If OpeTgtMode(ii) = "" Then OpeTgtMode(ii) = "TGT"
            Moji1 = VB6.Format(OpeTgtMode(ii), "@@@@@@")
            Moji = Moji & Moji1

            R = OpeValue(ii)
            If OpeTgtMode(ii) = "DSP" Then
                Moji1 = " xxxxxx "
            Else
                Moji1 = VB6.Format(R, "0.00E+00")
            End If
            Moji1 = VB6.Format(Moji1, "@@@@@@@@@")
            Moji = Moji & Moji1

            ' The divisor FMT² × (Noperand − jj) equals the sum of contributions. In the example
            ' above, 1.0/4 × 100 = 25% and 3.0/4 × 100 = 75%.
            If IoptimState = 2 Then
                RDivez = OpeStartFmt ^ 2 * (Noperand - jj)
                R = 0
                If Not RDivez = 0 Then R = (OpeValue(ii) / RDivez) * 100
                If OpeTgtMode(ii) = "DSP" Then
                    Moji1 = " xxxxxx "
                Else
                    Moji1 = VB6.Format(R, "0.000")
                End If
                Moji1 = VB6.Format(Moji1, "@@@@@@@@@")
                Moji = Moji & Moji1 & ControlChars.CrLf
            ElseIf IoptimState = 3 Then
                ' In stage 3 the shares add up to 100% only when OpeEndFmt was formed from these
                ' same OpeValue entries by the stage-2 formula.
                RDivez = OpeEndFmt ^ 2 * (Noperand - jj)
                R = 0
                If Not RDivez = 0 Then R = (OpeValue(ii) / RDivez) * 100
                If OpeTgtMode(ii) = "DSP" Then
                    Moji1 = " xxxxxx "
                Else
                    Moji1 = VB6.Format(R, "0.000")
                End If
                Moji1 = VB6.Format(Moji1, "@@@@@@@@@")
                Moji = Moji & Moji1 & ControlChars.CrLf
            End If
        Next ii

        If ComAnalysis.IRobust = 1 Then
            Moji = Moji & ComAnalysis.RobustMsg & ControlChars.CrLf & ControlChars.CrLf
        End If

        If ComAnalysis.GEflag = 1 And IoptimState = 3 Then
            Moji = Moji & GEmessage
        End If

        Cursor.Current = Cursors.Default
        ' Making the window TopMost and passing it as owner keeps the notice above the report
        ' window. OperandOut then redraws through a flag-1 call.
        If WindowOutFlag = 0 Then
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(Moji)
            If ComAnalysis.Language = "ENG" Then
                Moji5 = "Copied to clipboard."
            Else
                Moji5 = "クリップボードに表示内容をコピーしました。"
            End If
            OptimHyouji.TopMost = True
            MessageBox.Show(OptimHyouji, Moji5, AppName)
            OperandOut() 'Grirete画面表示
            Exit Sub
        End If
        Exit Sub

ErrorJump:
        Cursor.Current = Cursors.Default
        If ComAnalysis.Language = "ENG" Then
            MsgBox("Unexpected Error -- OptimizeCom.OperandClip", , AppName)
        Else
            MsgBox("予期しないエラーが発生しました--OptimizeCom.OperandClip", , AppName)
        End If
    End Sub

    ''' <summary>
    ''' Sizes the drawing surface like OperandOut and runs OperandClip with flag 1, which in stage 2
    ''' still updates OpeValue and OpeStartFmt. It then draws only GEmessage, not the operand table.
    ''' </summary>
    Public Sub OperandOut_GeOnTheWay() 'Global最適化局所解見つける途中
        'Optimモード　Elment 表示
        Dim R, dY, YY As Double
        Dim Y, XP, YP As Single
        Dim Moji As String
        Dim Graphics1 As Graphics = AutoRedraw(OptimHyouji.DrawP)
        Dim Font1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Brush1 As New SolidBrush(Color.Black)
        Dim SizeF1 As SizeF
        Dim ii As Short

        Graphics1.Clear(Color.White)
        Moji = DEFINI.LensHeadder
        On Error GoTo ErrorJump
        Cursor.Current = Cursors.WaitCursor

        Moji = "123456789012345678901234567890"
        SizeF1 = Graphics1.MeasureString(Moji, Font1)
        dY = SizeF1.Width : Y = SizeF1.Height
        YY = YY + (Y * 1.05)
        ' Height allows 2.5 lines per operand, and width allows 12 widths of the 30-digit
        ' reference string. Both only grow.
        R = YY * (Noperand * 2.5)
        If R >= OptimHyouji.DrawP.Height Then
            OptimHyouji.DrawP.Height = R
        End If
        R = dY * 8 * 1.5
        If R >= OptimHyouji.DrawP.Width Then
            OptimHyouji.DrawP.Width = R
        End If
        '描画
        ii = 1 : OperandClip(Moji, ii)
        XP = 0 : YP = Y * 0.5
        Graphics1.DrawString(GEmessage, Font1, Brushes.Black, XP, YP)
        Font1.Dispose() : Brush1.Dispose()

        Cursor.Current = Cursors.Default
        Exit Sub

ErrorJump:
        Cursor.Current = Cursors.Default
        If ComAnalysis.Language = "ENG" Then
            MsgBox("Unexpected Error -- GeOnTheWay", , AppName)
        Else
            MsgBox("予期しないエラーが発生しました--GeOnTheWay", , AppName)
        End If
        Font1.Dispose() : Brush1.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the operand report on OptimHyouji.DrawP using the same sizing as
    ''' OperandOut_GeOnTheWay, with the text taken from OperandClip with flag 1.
    ''' </summary>
    Public Sub OperandOut()
        'Optimモード　Elment 表示
        Dim R, dY, YY As Double
        Dim Y, XP, YP As Single
        Dim Moji As String
        Dim Graphics1 As Graphics = AutoRedraw(OptimHyouji.DrawP)
        Dim Font1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Brush1 As New SolidBrush(Color.Black)
        Dim SizeF1 As SizeF
        Dim ii As Short

        ' The surface is cleared only in stages 2 and 3. In other stages the new text is drawn
        ' over what is already there.
        If IoptimState = 2 Then
            Graphics1.Clear(Color.White)
            Moji = DEFINI.LensHeadder
        ElseIf IoptimState = 3 Then
            Graphics1.Clear(Color.White)
            Moji = DEFINI.LensHeadder
        End If

        On Error GoTo ErrorJump
        Cursor.Current = Cursors.WaitCursor

        Moji = "123456789012345678901234567890"
        SizeF1 = Graphics1.MeasureString(Moji, Font1)
        dY = SizeF1.Width : Y = SizeF1.Height
        YY = YY + (Y * 1.05)
        R = YY * (Noperand * 2.5)
        If R >= OptimHyouji.DrawP.Height Then
            OptimHyouji.DrawP.Height = R
        End If
        R = dY * 8 * 1.5
        If R >= OptimHyouji.DrawP.Width Then
            OptimHyouji.DrawP.Width = R
        End If
        '描画
        ii = 1 : OperandClip(Moji, ii)
        XP = 0 : YP = Y * 0.5
        Graphics1.DrawString(Moji, Font1, Brushes.Black, XP, YP)
        Font1.Dispose() : Brush1.Dispose()

        Cursor.Current = Cursors.Default
        Exit Sub

ErrorJump:
        Cursor.Current = Cursors.Default
        If ComAnalysis.Language = "ENG" Then
            MsgBox("Unexpected Error -- ElementOut", , AppName)
        Else
            MsgBox("予期しないエラーが発生しました--ElementOut", , AppName)
        End If
        Font1.Dispose() : Brush1.Dispose()
    End Sub

    ''' <summary>
    ''' Copies the whole operand list into the Wk arrays, then packs the non-DSP operands into the
    ''' live arrays in their original order. Example: modes TGT, DSP, LOB leave live entries 1 = old
    ''' 1 and 2 = old 3, with Noperand = 2. Live entries above the new count keep stale data. A
    ''' second call before OperandRestore would overwrite the Wk arrays with the reduced list.
    ''' </summary>
    Public Sub OperandSave()
        Dim ii, jj As Short
        NoperandWk = Noperand
        For ii = 1 To Noperand
            OpetypeWk(ii) = OpeType(ii)
            jsOpeWk(ii) = jsOpe(ii)
            jeOpeWk(ii) = jeOpe(ii)
            jOpeWk(ii) = jOpe(ii)
            OpeTgtModeWk(ii) = OpeTgtMode(ii)
            OpeTargetWk(ii) = OpeTarget(ii)
            OpeWeightWk(ii) = OpeWeight(ii)
            OpeObjWk(ii) = OpeObj(ii)
            OpeRefYWk(ii) = OpeRefY(ii)
            OpeRefXWk(ii) = OpeRefX(ii)
            OpeElmtWk(ii) = OpeElmt(ii)
            OpeValueWk(ii) = OpeValue(ii)
            OpeWeightedValueWk(ii) = OpeWeightedValue(ii)
        Next ii
        jj = 0
        ' jj counts only kept operands, so it never passes ii and each copy reads a Wk slot
        ' already filled above.
        For ii = 1 To NoperandWk
            If OpeTgtModeWk(ii) <> "DSP" Then
                jj = jj + 1
                OpeType(jj) = OpetypeWk(ii)
                jsOpe(jj) = jsOpeWk(ii)
                jeOpe(jj) = jeOpeWk(ii)
                jOpe(jj) = jOpeWk(ii)
                OpeTgtMode(jj) = OpeTgtModeWk(ii)
                OpeTarget(jj) = OpeTargetWk(ii)
                OpeWeight(jj) = OpeWeightWk(ii)
                OpeObj(jj) = OpeObjWk(ii)
                OpeRefY(jj) = OpeRefYWk(ii)
                OpeRefX(jj) = OpeRefXWk(ii)
                OpeElmt(jj) = OpeElmtWk(ii)
                OpeValue(jj) = OpeValueWk(ii)
                OpeWeightedValue(jj) = OpeWeightedValueWk(ii)
            End If
        Next ii
        Noperand = jj
        NoperandReduced = jj
    End Sub

    ''' <summary>
    ''' Puts back the full list saved by OperandSave. ReDim Preserve sets each live operand array's
    ''' upper bound to NoperandWk, keeping existing entries up to that index. Holding more operands
    ''' afterwards needs the arrays enlarged again. The Wk arrays keep their size.
    ''' </summary>
    Public Sub OperandRestore()
        ReDim Preserve OpeType(NoperandWk)
        ReDim Preserve jsOpe(NoperandWk)
        ReDim Preserve jeOpe(NoperandWk)
        ReDim Preserve jOpe(NoperandWk)
        ReDim Preserve OpeTgtMode(NoperandWk)
        ReDim Preserve OpeTarget(NoperandWk)
        ReDim Preserve OpeWeight(NoperandWk)
        ReDim Preserve OpeObj(NoperandWk)
        ReDim Preserve OpeRefY(NoperandWk)
        ReDim Preserve OpeRefX(NoperandWk)
        ReDim Preserve OpeElmt(NoperandWk)
        ReDim Preserve OpeValue(NoperandWk)
        ReDim Preserve OpeWeightedValue(NoperandWk)
        Noperand = NoperandWk
        Dim ii As Short
        ' Overwrites the live entries 1..NoperandWk with the saved copies, undoing the packing
        ' done by OperandSave.
        For ii = 1 To Noperand
            OpeType(ii) = OpetypeWk(ii)
            jsOpe(ii) = jsOpeWk(ii)
            jeOpe(ii) = jeOpeWk(ii)
            jOpe(ii) = jOpeWk(ii)
            OpeTgtMode(ii) = OpeTgtModeWk(ii)
            OpeTarget(ii) = OpeTargetWk(ii)
            OpeWeight(ii) = OpeWeightWk(ii)
            OpeObj(ii) = OpeObjWk(ii)
            OpeRefY(ii) = OpeRefYWk(ii)
            OpeRefX(ii) = OpeRefXWk(ii)
            OpeElmt(ii) = OpeElmtWk(ii)
            OpeValue(ii) = OpeValueWk(ii)
            OpeWeightedValue(ii) = OpeWeightedValueWk(ii)
        Next ii
    End Sub
End Module
