' Gathers the surface numbers, step count, gaikei, kaitenkaku, step range and defocus for a cam
' table. On OK it computes, for each zoom step, the solved spacing changes and optical values and
' writes them row by row to CamOut. The work runs through shared module state: Th holds spacings,
' and Astep, Bstep, Cstep, Dstep, Fstep and Xstep hold per-step values indexed from -5 upward,
' while NstepV, SstepV, EstepV, CamTypeV, InnerFlag, Gunsu and Finite choose the path. Field
' handlers commit an entry on Enter or on leaving, and most Leave handlers reset BariType to its
' first item and the range to -5..NstepV+5, so a vari choice must be made after the other fields.
' InnerOK and VariOK fill the step arrays from VariFile.txt, and InnerOK also from Compe.txt and
' Defocus.txt, before the table is built.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Public Class LoadCPO4A
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Loads the step tables for the InnerFlag path from three text files, all through file number
    ''' 5, and fills the dialog from them. NonFlag is returned by reference: 0 on success, 1 when a
    ''' step count does not match or the user cancels the confirmation. Files are read in the order
    ''' VariFile.txt, Compe.txt, Defocus.txt, and each one is closed before the next FileOpen reuses
    ''' number 5.
    ''' </summary>
    Private Sub InnerOK(ByRef NonFlag As Short)
        NonFlag = 0

        FileOpen(5, "VariFile.txt", OpenMode.Input)

        Dim ADATA As String = ""
        ADATA = LineInput(5)
        Dim BDATA As String
        Dim INo, Temp, Xi, iO As Short
        Dim yy As Single
        Dim jj As Short

        ' The first line holds NstepV, gaikei and kaitenkaku as its first three fields. Each
        ' nextString call yields the following field in BDATA, which the repeated calls here rely
        ' on, and Val turns an unreadable field into 0.
        ComAnalysis.nextString(ADATA, BDATA)
        NstepV = Val(BDATA)
        ComAnalysis.nextString(ADATA, BDATA)
        gaikei = Val(BDATA)
        ComAnalysis.nextString(ADATA, BDATA)
        kaitenkaku = Val(BDATA)
        ' There is one line per step from -5 to NstepV+5, so NstepV = 20 needs 31 lines. The first
        ' field goes into Xi and is not stored; the second fills Xstep and the third fills Astep
        ' at the loop index, not at that first field.
        For INo = -5 To NstepV + 5
            ADATA = ""
            ADATA = LineInput(5)
            ComAnalysis.nextString(ADATA, BDATA)
            Xi = Val(BDATA)
            ComAnalysis.nextString(ADATA, BDATA)
            Xstep(INo) = Val(BDATA)
            ComAnalysis.nextString(ADATA, BDATA)
            Astep(INo) = Val(BDATA)
        Next INo

        FileClose(5)

        FileOpen(5, "Compe.txt", OpenMode.Input)

        ' The first value in Compe.txt is its step count and must equal NstepV from VariFile.txt.
        ' Otherwise the message says the compe step count differs from the vari step count, the
        ' file is closed and NonFlag becomes 1.
        Input(5, jj)

        If jj <> NstepV Then
            MsgBox("ｺﾝﾍﾟのｽﾃｯﾌﾟ数がﾊﾞﾘのｽﾃｯﾌﾟ数と異なります", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "ｲﾝﾅｰﾌｫｰｶｽｽﾞｰﾑ")
            NonFlag = 1
            FileClose(5)
            Exit Sub
        End If
        ' Only the third field of each line is kept, negated, in Cstep. With InnerFlag set, Cam_OK
        ' later derives Bstep as -Cstep - Astep, so the sign taken here feeds that sum.
        For INo = -5 To jj + 5
            ADATA = ""
            ADATA = LineInput(5)
            ComAnalysis.nextString(ADATA, BDATA)
            Xi = Val(BDATA)
            ComAnalysis.nextString(ADATA, BDATA)
            ComAnalysis.nextString(ADATA, BDATA)
            Cstep(INo) = -Val(BDATA)
        Next INo
        FileClose(5)

        ' Defocus.txt uses the same layout and the same step-count check as Compe.txt, but its
        ' third field goes into Dstep unchanged.
        FileOpen(5, "Defocus.txt", OpenMode.Input)

        Input(5, jj)
        If jj <> NstepV Then
            MsgBox("ﾃﾞﾌｫｰｶｽのｽﾃｯﾌﾟ数がﾊﾞﾘのｽﾃｯﾌﾟ数と異なります", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "ｲﾝﾅｰﾌｫｰｶｽｽﾞｰﾑ")
            NonFlag = 1
            FileClose(5)

            Exit Sub
        End If
        For INo = -5 To jj + 5
            ADATA = ""
            ADATA = LineInput(5)
            ComAnalysis.nextString(ADATA, BDATA)
            Xi = Val(BDATA)
            ComAnalysis.nextString(ADATA, BDATA)
            ComAnalysis.nextString(ADATA, BDATA)
            Dstep(INo) = Val(BDATA)
        Next INo
        FileClose(5)

        ' The loaded values are formatted and right-aligned with @ placeholders. Text2 shows
        ' Th(Th1V) plus the Astep of step NstepV, the spacing reached at the last step: 12.5 + 7.5
        ' shows 20.0000.
        BDATA = VB6.Format(gaikei, "#####0.0000")
        CamGaikei.Text = VB6.Format(BDATA, "@@@@@@@@@@@")
        BDATA = VB6.Format(kaitenkaku, "###0")
        CamKaitenkaku.Text = VB6.Format(BDATA, "@@@@@@@@@@@")
        BDATA = VB6.Format(Th(Th1V) + Astep(NstepV), "#####0.0000")
        Text2.Text = VB6.Format(BDATA, "@@@@@@@@@@@")
        BDATA = VB6.Format(NstepV, "###0")
        Nstep.Text = VB6.Format(BDATA, "@@@@@")
        ' The range is forced to -5..NstepV+5, the same span the files supply.
        SstepV = -5
        BDATA = VB6.Format(SstepV, "###0")
        Sstep.Text = VB6.Format(BDATA, "@@@@@")
        EstepV = NstepV + 5
        BDATA = VB6.Format(EstepV, "###0")
        Estep.Text = VB6.Format(BDATA, "@@@@@")
        ' MsgBox returns 2 for Cancel, which becomes NonFlag 1 so that Cam_OK stops before
        ' computing.
        iO = MsgBox("セットされたデータを確認して下さい", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "ｲﾝﾅｰﾌｫｰｶｽｽﾞｰﾑ")
        If iO = 2 Then NonFlag = 1
        Exit Sub

    End Sub
    ''' <summary>
    ''' Measures Moji in a 10-point font on the Graphics obtained from AutoRedraw for CamOut.DrawP,
    ''' keeping the width in X and the height in Y. For the first cell of a row, callers pass startx
    ''' 600 and Haba 0; for later cells they pass startx 0 and Haba 1000, and cont 0 only for a
    ''' row's last cell. The font, brush and Graphics are disposed before returning, so none of them
    ''' may be kept past the call.
    ''' </summary>
    Private Sub Lcamone(ByVal Moji As String, ByVal startx As Single, ByVal Haba As Single, ByVal cont As Single)
        Dim yy As System.Drawing.Graphics
        yy = AutoRedraw(CamOut.DrawP)
        Dim fn As New System.Drawing.Font("ＭＳ 明朝", 10, System.Drawing.FontStyle.Regular)
        Dim sb As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim SiT As New System.Drawing.SizeF
        Dim X, Y As Single

        SiT = yy.MeasureString(Moji, fn)
        X = SiT.Width
        Y = SiT.Height

        If startx = 0 Then

        Else

        End If
        If cont = 1 Then

        Else

        End If
        fn.Dispose()
        sb.Dispose()
        yy.Dispose()
    End Sub
    ''' <summary>
    ''' Runs when the saved-vari choice is picked. It checks that the four-group case applies and
    ''' that the three surface numbers are ordered, then loads NstepV, gaikei, kaitenkaku, Xstep and
    ''' Astep from VariFile.txt and shows them. A failed check puts BariType back to its first item
    ''' in black with CamTypeV 0, so Cam_OK then treats the vari as a straight one to be generated.
    ''' </summary>
    Private Sub VariOK(ByVal NonFlag As Short)
        Dim Temp, Ei, Yi As Integer
        Dim BDATA As String

        ' Only Gunsu 4 is accepted; the message says the option cannot be used except for four
        ' groups at infinity.
        If Gunsu <> 4 Then
            MsgBox("4群無限以外には適用できません", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "カム計算データ作成")
            BariType.Text = BariType.Items(0)
            BariType.ForeColor = System.Drawing.Color.Black
            CamTypeV = 0
            Exit Sub
        End If

        NonFlag = 0
        ' Temp, Ei and Yi are the surface numbers typed into Th1, Th2 and Th3.
        Temp = Val(Th1.Text)
        Ei = Val(Th2.Text)
        Yi = Val(Th3.Text)

        ' The checks run in order and the first failure sets the code. It is 1 for Th1 at or below
        ' 1, 2 for Th3 above Msurf-1, 3 when Th2 is not above Th1 and 4 when Th3 is not above Th2.
        ' Codes 5 to 7 follow when Rn of that surface in column 1 is not 1. For Th1 3, Th2 3 and
        ' Th3 9 the code is 3.
        If Temp <= 1 Then
            NonFlag = 1
        ElseIf Yi > Msurf - 1 Then
            NonFlag = 2
        ElseIf Ei <= Temp Then
            NonFlag = 3
        ElseIf Yi <= Ei Then
            NonFlag = 4
        ElseIf Rn(Temp, 1) <> 1 Then
            NonFlag = 5
        ElseIf Rn(Ei, 1) <> 1 Then
            NonFlag = 6
        ElseIf Rn(Yi, 1) <> 1 Then
            NonFlag = 7
        End If
        ' Every nonzero code shows the same message about an unsuitable surface number and returns
        ' focus to Th1.
        If NonFlag <> 0 Then
            MsgBox("不適切な面番号があります", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "カム計算データ作成")
            BariType.Text = BariType.Items(0)
            BariType.ForeColor = System.Drawing.Color.Black
            CamTypeV = 0
            Th1.Focus()
            Exit Sub
        End If


        ' The layout matches InnerOK: a header line with NstepV, gaikei and kaitenkaku, then
        ' NstepV+11 step lines whose second and third fields fill Xstep and Astep. Temp is reused
        ' as the step index.
        FileOpen(5, "VariFile.txt", OpenMode.Input)

        Dim ADATA As String = ""
        ADATA = LineInput(5)
        Dim Xi, iO As Short

        ComAnalysis.nextString(ADATA, BDATA)
        NstepV = Val(BDATA)
        ComAnalysis.nextString(ADATA, BDATA)
        gaikei = Val(BDATA)
        ComAnalysis.nextString(ADATA, BDATA)
        kaitenkaku = Val(BDATA)
        For Temp = -5 To NstepV + 5
            ADATA = ""
            ADATA = LineInput(5)
            ComAnalysis.nextString(ADATA, BDATA)
            Xi = Val(BDATA)
            ComAnalysis.nextString(ADATA, BDATA)
            Xstep(Temp) = Val(BDATA)
            ComAnalysis.nextString(ADATA, BDATA)
            Astep(Temp) = Val(BDATA)
        Next Temp

        FileClose(5)

        BDATA = VB6.Format(gaikei, "#####0.0000")
        CamGaikei.Text = VB6.Format(BDATA, "@@@@@@@@@@@")
        BDATA = VB6.Format(kaitenkaku, "###0")
        CamKaitenkaku.Text = VB6.Format(BDATA, "@@@@@@@@@@@")
        BDATA = VB6.Format(Th(Th1V) + Astep(NstepV), "#####0.0000")
        Text2.Text = VB6.Format(BDATA, "@@@@@@@@@@@")
        BDATA = VB6.Format(NstepV, "###0")
        Nstep.Text = VB6.Format(BDATA, "@@@@@")
        SstepV = -5
        BDATA = VB6.Format(SstepV, "###0")
        Sstep.Text = VB6.Format(BDATA, "@@@@@")
        EstepV = NstepV + 5
        BDATA = VB6.Format(EstepV, "###0")
        Estep.Text = VB6.Format(BDATA, "@@@@@")
        ' The answer changes only the local NonFlag; the arrays loaded above are kept whether OK
        ' or Cancel is chosen.
        iO = MsgBox("カム外径などセットされたデータを確認して下さい", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "4群無限保存ﾊﾞﾘ使用ｽﾞｰﾑ")
        If iO = 2 Then NonFlag = 1
        Exit Sub

    End Sub
    ''' <summary>
    ''' Blanks every entry field with space padding and sets the labels for four groups or for two
    ''' groups; with two groups, InStart and InEnd are hidden. It then fills the four BariType
    ''' choices and shows the starting Bf taken from Bt(0).
    ''' </summary>
    Private Sub LoadCPO4A_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim ADATA As String = ""
        Th1.Text = "     "
        Th2.Text = "     "
        Th3.Text = "     "
        CamGaikei.Text = "           "
        CamKaitenkaku.Text = "           "

        If Gunsu = 4 Then
            Label1.Text = "1-2群間隔の初期値"
            Label2.Text = "1-2群間隔の最大値"
            StepDeltaLabel.Text = "1-2群間隔の1ｽﾃｯﾌﾟ値"
        ElseIf Gunsu = 2 Then
            Label1.Text = "物点距離の初期値"
            Label2.Text = "物点距離の最大値"
            StepDeltaLabel.Text = "物点距離の1ｽﾃｯﾌﾟ値"
            InStart.Visible = False
            InEnd.Visible = False
        End If
        Text1.Text = "           "
        Text2.Text = "           "
        StepDeltaLabel.Visible = False
        DeltaTh1.Text = "           "
        DeltaTh1.Visible = False

        Nstep.Text = "     "
        NstepV = 0

        ' The item order matters. Index 0 is the straight-vari choice that the Leave handlers
        ' restore, and the BariType handlers match the four texts literally to set CamType 0 to 3.
        BariType.Items.Insert(0, "直線バリを生成")
        BariType.Items.Insert(1, "既存直線バリを使用")
        BariType.Items.Insert(2, "補正バリを使用")
        BariType.Items.Insert(3, "保存バリを使用")
        BariType.Text = BariType.Items(0)
        CamTypeV = 0

        Sstep.Text = "     "
        Estep.Text = "     "
        CamDefocus.Text = "           "
        PreDefocus.Text = "           "
        Dim bDATA As String = VB6.Format(Bt(0), "#####0.0000")
        Dim CAPTION1 As String = "ｽﾀｰﾄ時の Bf=" & bDATA
        Label16.Text = CAPTION1

    End Sub

    ''' <summary>
    ''' Builds the cam table. It prepares the step arrays and defocus, shows CamOut and fixes the
    ''' surface range of each group. Then, for each step from SstepV to EstepV, it solves the
    ''' spacings, computes EFL, Bf and slope, and sends a formatted row to CamOut through Lcamone.
    ''' Th is changed inside each step and restored at its end, so after the loop Th holds its entry
    ''' values.
    ''' </summary>
    Private Sub Cam_OK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cam_OK.Click

        Dim NonFlag As Short
        Dim INo, StepNo As Integer
        Dim JJJ, III, II, GGG, JJ, GG, III1, II1 As Integer
        Dim GA, GB, GC, GD As Double
        Dim DeltaTh, Bf, Efl4, Hf4, Hb4, Dist4, Ttl4 As Double
        Dim SaveTh0, SaveThA, FrontBf, MinusC, FrontHf, FrontHb As Double
        Dim Space23, SpaceWork, Hf3, Hb3, MinusC3, Root, Move3 As Double
        Dim Aans, Bans, Cans, Dans, Diff1, Diff2 As Double
        Dim R0, R1, R2, R3, R4, SR, ER, InThS, InThE As Double
        Dim Efl, BfOut, Hf, Hb, InvMag, Angle, Blank As Double
        Dim ArcLen, Ds As Double
        Dim XSTR As String

        ' With InnerFlag set, InnerData and then InnerOK must both succeed; if either leaves
        ' NonFlag nonzero, the click ends with nothing computed.
        If InnerFlag = 1 Then
            InnerData(NonFlag)
            If NonFlag <> 0 Then Exit Sub

            InnerOK(NonFlag)
            If NonFlag <> 0 Then Exit Sub
        End If

        ' The offsets and widths on CamOut are reset to zero before a new table is drawn.
        CamOut.UcamStart.Text = "      0.0"
        CamOut.UcamStartx.Text = "0"
        CamOut.CamHaba.Text = "0.0"
        UcamStartV = 0.0#
        UcamStartxV = 0.0#
        CamHabaV = 0.0#
        UcamStartDV = 0.0#
        ShiftX = 0.0#
        ShiftY = 0.0#
        YsaidaiJissunV = 0.0#
        CamOut.YsaidaiJissun.Text = "          0.0"

        ' Without InnerFlag and with a straight vari (CamTypeV 0), Astep and Dstep are cleared
        ' over -10..1450, because the loop below refills Astep and the defocus step refills Dstep.
        ' With InnerFlag, Bstep is derived at every index as -Cstep - Astep: Astep 2.0 and Cstep
        ' -0.5 give Bstep -1.5.
        If InnerFlag = 0 Then
            If CamTypeV = 0 Then
                For INo = -10 To 1450
                    Astep(INo) = 0#
                    Dstep(INo) = 0#
                Next INo
            End If
        Else
            For INo = -10 To 1450
                Bstep(INo) = -Cstep(INo) - Astep(INo)
            Next INo
        End If

        If InnerFlag = 1 Then

            SetDefocus()

        Else

            ' ShiftMode 0 builds a linear defocus in which each step adds CamDefocusV to a running
            ' value, so the first step already includes one increment. With PreDefocus 0.10 and
            ' CamDefocus 0.02, steps -5, -4 and -3 get 0.12, 0.14 and 0.16.
            If ShiftMode = 0 Then
                PreDefocusV = Val(PreDefocus.Text)
                For INo = SstepV To EstepV
                    PreDefocusV = PreDefocusV + CamDefocusV
                    Dstep(INo) = PreDefocusV
                Next
            ElseIf ShiftMode = 1 Then
                SetDefocus()
            End If

        End If

        ' CamOut is shown, sized and captioned before any row is written. DrawP is hidden, SuHyou
        ' disabled and SuFile hidden, and BariHosei is enabled except with InnerFlag.
        Me.Hide() : CamOut.Show()
        CamOut.Top = 0
        CamOut.Left = 0
        CamOut.Height = 7200
        CamOut.Width = 12000
        CamOut.Text = "ズームポジションの変化"

        CamGraphGener = 0
        CamOut.DrawP.Visible = False

        CamOut.SuHyou.Enabled = False
        CamOut.BariHosei.Enabled = True
        CamOut.SuFile.Visible = False

        If InnerFlag = 1 Then
            CamOut.BariHosei.Enabled = False
        End If

        ' For four groups the surface ranges are JJJ..III, II..GGG, JJ..GG and III1..II1, split at
        ' Th1V, Th2V and Th3V. With Th1V 4, Th2V 8, Th3V 12 and Msurf 17 they are 1-4, 5-8, 9-12
        ' and 13-16, and Th(III) is the spacing that each step value moves.
        If Gunsu = 4 Then
            JJJ = 1
            III = Th1V
            II = III + 1
            GGG = Th2V
            JJ = GGG + 1
            GG = Th3V
            III1 = GG + 1
            II1 = Msurf - 1
        End If
        ' For two groups the first range collapses to surface 1 and the last to the single surface
        ' Msurf-1. Because III1 then equals II1, the rear-group branch below always takes Dist4 =
        ' -Bf.
        If Gunsu = 2 Then
            JJJ = 1 : III = 1 : II = 1
            GGG = Th2V : JJ = GGG + 1
            GG = Msurf - 1 : III1 = GG : II1 = GG
        End If


        ' ArcLen is gaikei times pai times kaitenkaku over 360, and Ds divides it into NstepV
        ' equal parts. Ds is the run used for each row's slope angle, so doubling NstepV halves
        ' Ds.
        ArcLen = gaikei * pai * kaitenkaku / 360
        Ds = ArcLen / NstepV

        ' TTL(0) spans the whole system and TTL(1) to TTL(4) each span one group, all measured
        ' with the spacings present before the loop.
        Call CalcTTL(TTL(0), 1, Msurf - 1)
        Call CalcTTL(TTL(1), JJJ, III)
        Call CalcTTL(TTL(2), II, GGG)
        Call CalcTTL(TTL(3), JJ, GG)
        Call CalcTTL(TTL(4), III1, II1)

        If InnerFlag = 0 Then
            If Gunsu = 2 Then
                Gunsu = 2.4
            End If

            If Gunsu = 2.4 Then
                Gunsu = 2
            End If

        End If

        ' Head holds the column titles. In the two-group case, columns 2 to 4 are retitled for the
        ' object distance, 1-2 group and Bf changes, and the magnification title is set only for
        ' Finite 1.
        Head(1) = "No."
        Head(2) = "1-2群間δ"
        If Gunsu = 2 Then Head(2) = "物点距離δ"
        Head(3) = "2-3群間δ"
        If Gunsu = 2 Then Head(3) = "1-2群間δ"
        Head(4) = "3-4群間δ"
        If Gunsu = 2 Then Head(4) = "    δBf  "
        Head(5) = "  E.F.L. "
        Head(6) = "   Bf   "
        Head(7) = " ﾌｫｰｶｽｼﾌﾄ"
        If Finite = 1 Then Head(8) = "近軸横倍率"
        Head(9) = " 勾配deg."

        ' The header row uses the same column order as the data rows below. It adds three columns
        ' with InnerFlag and two with Finite 1, so a new column must be added to both.
        Call Lcamone(Head(1), 600, 0, 1)
        Call Lcamone(Head(2), 0, 1000, 1)
        Call Lcamone(Head(3), 0, 1000, 1)
        Call Lcamone(Head(4), 0, 1000, 1)
        If InnerFlag = 1 Then
            Call Lcamone("IF_Th(i-1)", 0, 1000, 1)
            Call Lcamone("IF_Th(j)", 0, 1000, 1)
            Call Lcamone("IF移動量", 0, 1000, 1)
        End If
        Call Lcamone(Head(5), 0, 1000, 1)
        Call Lcamone(Head(6), 0, 1000, 1)
        Call Lcamone(Head(7), 0, 1000, 1)
        If Finite = 1 Then
            Call Lcamone(Head(8), 0, 1000, 1)
            Call Lcamone("( 逆倍率 )", 0, 1000, 1)
        End If
        Call Lcamone(Head(9), 0, 1000, 0)

        MsgPrintFlag = 1

        ' With InnerFlag the computed range is always -5..NstepV+5, regardless of the Sstep and
        ' Estep fields.
        If InnerFlag = 1 Then
            SstepV = -5
            EstepV = NstepV + 5
        End If

        For StepNo = SstepV To EstepV

            If InnerFlag = 0 Then

                ' For a straight vari the step value grows linearly, so DeltaThV 0.5 at step 6
                ' gives 3.0. For any other vari type the value is read from Astep.
                DeltaTh = DeltaThV * StepNo

                If CamTypeV <> 0 Then
                    DeltaTh = Astep(StepNo)
                End If

                ' Dist4 is solved from the rear group's Gauss values for the target Bf = Bt(0) +
                ' Dstep(StepNo). With Efl4 = -1/GC and the offsets Hf4 and Hb4, it equals
                ' 1/(1/Efl4 - 1/(Bf - Hb4)) - Hf4. A zero GC uses the CalcTTLA length instead, and
                ' a one-surface rear group gives -Bf.
                If III1 <> II1 Then
                    Call Gauss(III1, II1, GA, GB, GC, GD)
                    If GC <> 0 Then
                        Efl4 = -1 / GC
                        Hf4 = (GD - 1) / GC
                        Hb4 = (1 - GA) / GC
                        Bf = Bt(0) + Dstep(StepNo)
                        Dist4 = 1 / Efl4 - 1 / (Bf - Hb4)
                        Dist4 = 1 / Dist4 - Hf4
                    Else
                        Bf = Bt(0) + Dstep(StepNo)
                        Call CalcTTLA(Ttl4, III1, II1)
                        Dist4 = -(Bf + Ttl4)
                    End If
                Else
                    Bf = Bt(0) + Dstep(StepNo)
                    Dist4 = -Bf
                End If

                ' The step value sits in Th(0) or Th(III) only long enough for Gauss to give the
                ' front group's FrontBf. The saved value is then put back, because Space23 below
                ' adds DeltaTh to the unchanged spacing explicitly.
                If Gunsu = 2 Then
                    SaveTh0 = Th(0)
                    Th(0) = SaveTh0 + DeltaTh
                End If

                If Gunsu = 4 Then
                    SaveThA = Th(III)
                    Th(III) = SaveThA + DeltaTh
                End If

                Call Gauss(JJJ, GGG, GA, GB, GC, GD)
                FrontBf = -GA / GC

                ' With Finite 1 and a nonzero Th(0), FrontBf is replaced by FrontHb + 1/(-GC -
                ' 1/(Th(0) + FrontHf)), which accounts for the object at Th(0).
                If (Finite = 1) And (Th(0) <> 0) Then
                    MinusC = -GC
                    FrontHf = (GD - 1) / GC
                    FrontHb = (1 - GA) / GC
                    FrontBf = FrontHb + 1 / (MinusC - 1 / (Th(0) + FrontHf))
                End If

                If Gunsu = 2 Then Th(0) = SaveTh0
                If Gunsu = 4 Then Th(III) = SaveThA

                ' Space23 is the length left for group 3 and the spacings on either side of it.
                ' For four groups it is the total length minus groups 1, 2 and 4, the moved
                ' spacing with DeltaTh, FrontBf and Dist4. TTL(0) 100, TTL(1) 20, TTL(2) 10,
                ' Th(III) 5, DeltaTh 3, FrontBf 30, Dist4 12 and TTL(4) 8 give 12.
                If (Gunsu = 2) And (Finite = 1) Then
                    Space23 = TTL(0) + Th(0) + Bt(0) - TTL(2) - FrontBf - Th(0) _
                  - DeltaTh
                ElseIf Gunsu = 4 Then
                    Space23 = TTL(0) - TTL(1) - TTL(2) - Th(III) - DeltaTh _
                  - FrontBf - Dist4 - TTL(4)
                Else

                End If

                ' From group 3's Gauss values, with GA as the free length SpaceWork - TTL(3) and
                ' MinusC3 = -GC, GB and GC become the coefficients of x² + GB·x + GC = 0. Its root
                ' x is the spacing before group 3, and Move3 = GA - x is the spacing after it. GA
                ' to GD are reused as scratch, so the earlier Gauss results are overwritten here.
                Call Gauss(JJ, GG, GA, GB, GC, GD)
                Hf3 = (GD - 1) / GC
                Hb3 = (1 - GA) / GC
                MinusC3 = -GC
                SpaceWork = Space23
                GA = SpaceWork - TTL(3)
                GB = Hf3 - GA + Hb3
                GC = -(GA + Hf3 - Hb3) / MinusC3
                GC = Hf3 * (Hb3 - GA) - GC
                ' Abs keeps Sqrt defined even when the discriminant is negative. GB -10 and GC 16
                ' give GD 36 and roots 8 and 2, so Move3 is GA-8 or GA-2.
                GD = System.Math.Abs(GB * GB - 4 * GC)
                Root = (-GB + System.Math.Sqrt(GD)) / 2
                Move3 = GA - Root
                Aans = FrontBf + Root
                Bans = Move3 + Dist4
                If Gunsu = 2 Then Bans = Move3

                Root = (-GB - System.Math.Sqrt(GD)) / 2
                Move3 = GA - Root
                Cans = FrontBf + Root
                Dans = Move3 + Dist4
                If Gunsu = 2 Then Dans = Move3

                ' Both roots become candidate spacing pairs, and the pair whose rear spacing is
                ' closer to the current Th(GG) is kept. The table therefore follows the branch
                ' nearest the starting layout; on a tie the first root stays.
                R1 = Aans : R3 = Bans

                Diff1 = System.Math.Abs(Bans - Th(GG)) : Diff2 = System.Math.Abs(Dans - Th(GG))

                If Diff1 > Diff2 Then

                    R1 = Cans : R3 = Dans

                End If

                ' R0, R2 and R4 save the spacings before they are replaced for the whole-system
                ' Gauss call, and they are restored after the row values are read.
                If Gunsu = 2 Then R2 = Th(0)
                If Gunsu = 4 Then R2 = Th(III)

                R0 = Th(GGG)
                R4 = Th(GG)

                If Gunsu = 2 Then
                    Th(0) = R2 + DeltaTh
                End If

                If Gunsu = 4 Then
                    Th(III) = R2 + DeltaTh
                End If

                Th(GGG) = R1 : Th(GG) = R3
                Call Gauss(1, Msurf - 1, GA, GB, GC, GD)
                ' Astep is written only for a straight vari, since the other types already
                ' supplied it. Bstep and Cstep are the changes of the two solved spacings from
                ' their starting values.
                If CamTypeV = 0 Then Astep(StepNo) = DeltaTh
                Bstep(StepNo) = R1 - R0
                Cstep(StepNo) = R3 - R4
            Else
                ' With InnerFlag, the three spacings move by the stored step values and InnerZoom
                ' returns InThS and InThE for the target Bf. Fstep is the negated change of
                ' Th(InEndV) from ER. SR and ER are saved first because Th(InStartV - 1) and
                ' Th(InEndV) are overwritten.
                R2 = Th(III) : R0 = Th(GGG) : R4 = Th(GG)
                SR = Th(InStartV - 1) : ER = Th(InEndV)
                Th(III) = Th(III) + Astep(StepNo)
                Th(GGG) = Th(GGG) + Bstep(StepNo)
                Th(GG) = Th(GG) + Cstep(StepNo)

                Bf = Bt(0) + Dstep(StepNo)
                Call InnerZoom(Bf, InThS, InThE)
                Fstep(StepNo) = -(InThE - ER)
                Th(InStartV - 1) = InThS : Th(InEndV) = InThE

                Call Gauss(1, Msurf - 1, GA, GB, GC, GD)
            End If

            ' Efl, BfOut, Hf and Hb come from the whole-system Gauss result of either branch. For
            ' Finite 1 with a nonzero Th(0), BfOut is recomputed for the object at Th(0), Tmag is
            ' -(BfOut - Hb)/(Th(0) + Hf) and InvMag is its reciprocal.
            Efl = -1 / GC : BfOut = -GA / GC
            Hf = (GD - 1) / GC : Hb = (1 - GA) / GC
            Tmag = 0
            If (Finite = 1) And (Th(0) <> 0) Then
                BfOut = Hb + 1 / (-GC - 1 / (Th(0) + Hf))
                Tmag = -(BfOut - Hb) / (Th(0) + Hf)
                InvMag = 1 / Tmag
            End If

            ' Restoring here, after the optical values are read, makes every step start from the
            ' same spacings, so step values are never applied on top of one another.
            If Gunsu = 2 Then Th(0) = R2
            If Gunsu = 4 Then Th(III) = R2
            Th(GGG) = R0 : Th(GG) = R4

            If InnerFlag = 1 Then
                Th(InStartV - 1) = SR
                Th(InEndV) = ER
            End If

            ' The slope is that of the change in Cstep from the previous step over Ds, converted
            ' to degrees by 180/pai; a rise equal to Ds gives 180/pai times Atan(1). On the first
            ' row Angle keeps its initial 0.
            If StepNo > SstepV Then Angle = (180 / pai * System.Math.Atan((Cstep(StepNo) - Cstep(StepNo - 1)) / Ds))

            ' Row values are formatted with three decimals, except the magnification pair, which
            ' uses four.
            Ustr(1) = VB6.Format(StepNo, "####0")
            Ustr(2) = VB6.Format(Astep(StepNo), "###0.000")
            Ustr(3) = VB6.Format(Bstep(StepNo), "###0.000")
            Ustr(4) = VB6.Format(Cstep(StepNo), "###0.000")
            If InnerFlag = 1 Then
                Vstr(1) = VB6.Format(InThS, "###0.000")
                Vstr(2) = VB6.Format(InThE, "###0.000")
                Vstr(3) = VB6.Format(Fstep(StepNo), "###0.000")
            End If
            Blank = 0.0#
            Ustr(5) = VB6.Format(Blank, "###0.000")
            Ustr(6) = VB6.Format(Efl, "###0.000")
            Ustr(7) = VB6.Format(BfOut, "###0.000")
            Ustr(8) = VB6.Format(Dstep(StepNo), "###0.000")
            If Finite = 1 Then
                Ustr(9) = VB6.Format(Tmag, "####0.0000")
                XSTR = VB6.Format(InvMag, "####0.0000")
            End If
            Ustr(10) = VB6.Format(Angle, "###0.000")
            ' Cells follow the header order: step, the three spacing changes, the optional
            ' InnerFlag values, EFL, Bf, defocus, the optional magnification and its inverse, and
            ' finally the slope with cont 0 to close the row.
            Call Lcamone(Ustr(1), 600, 0, 1)
            Call Lcamone(Ustr(2), 0, 1000, 1)
            Call Lcamone(Ustr(3), 0, 1000, 1)
            Call Lcamone(Ustr(4), 0, 1000, 1)
            If InnerFlag = 1 Then
                Call Lcamone(Vstr(1), 0, 1000, 1)
                Call Lcamone(Vstr(2), 0, 1000, 1)
                Call Lcamone(Vstr(3), 0, 1000, 1)
            End If
            Call Lcamone(Ustr(6), 0, 1000, 1)
            Call Lcamone(Ustr(7), 0, 1000, 1)
            Call Lcamone(Ustr(8), 0, 1000, 1)
            If Finite = 1 Then
                Call Lcamone(Ustr(9), 0, 1000, 1)
                Call Lcamone(XSTR, 0, 1000, 1)
            End If
            Call Lcamone(Ustr(10), 0, 1000, 0)

        Next StepNo

    End Sub
    ''' <summary>
    ''' Down arrow (key code 40) moves to Th1; Up (38) does nothing.
    ''' </summary>
    Private Sub Cam_OK_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Cam_OK.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = 40 Then
            Th1.Focus()
        ElseIf KeyCode = 38 Then
        End If
    End Sub
    ''' <summary>
    ''' Hides the dialog without computing, and the shared values entered so far stay set.
    ''' </summary>
    Private Sub Cam_Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cam_Cancel.Click
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Maps the displayed choice to CamType 0 to 3 and CamTypeV, and only the straight-vari choice
    ''' resets the text colour. When a Leave handler changes BariType.Text to item 0, this handler
    ''' is what sets CamTypeV back to 0.
    ''' </summary>
    Private Sub BariType_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BariType.TextChanged
        'バリの初期値を設定

        If BariType.Text = "直線バリを生成" Then
            CamType.Text = "0"
            BariType.ForeColor = System.Drawing.Color.Black
        End If
        If BariType.Text = "既存直線バリを使用" Then CamType.Text = "1"
        If BariType.Text = "補正バリを使用" Then CamType.Text = "2"
        If BariType.Text = "保存バリを使用" Then CamType.Text = "3"

        CamTypeV = Val(CamType.Text)
    End Sub
    ''' <summary>
    ''' A click also sets the colour: black, magenta or red. Choosing the saved vari (CamTypeV 3)
    ''' runs VariOK at once to load VariFile.txt, and its checks may put the choice back to the
    ''' straight vari.
    ''' </summary>
    Private Sub BariType_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BariType.Click
        Dim NonFlag As Short

        If BariType.Text = "直線バリを生成" Then
            CamTypeV = 0
            BariType.ForeColor = System.Drawing.Color.Black
        ElseIf BariType.Text = "既存直線バリを使用" Then
            CamTypeV = 1
            BariType.ForeColor = System.Drawing.Color.Magenta
        ElseIf BariType.Text = "補正バリを使用" Then
            CamTypeV = 2
            BariType.ForeColor = System.Drawing.Color.Red
        ElseIf BariType.Text = "保存バリを使用" Then
            CamTypeV = 3
            BariType.ForeColor = System.Drawing.Color.Red

            Call VariOK(NonFlag)

        End If
    End Sub
    ''' <summary>
    ''' Enter only maps the text to CamType and moves focus to Sstep; CamTypeV is set by the change
    ''' handlers.
    ''' </summary>
    Private Sub BariType_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BariType.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim yy1, yy2, yy3 As String
        If Chr(KeyAscii) = Chr(13) Then
            If BariType.Text = "直線バリを生成" Then CamType.Text = "0"
            If BariType.Text = "既存直線バリを使用" Then CamType.Text = "1"
            If BariType.Text = "補正バリを使用" Then CamType.Text = "2"
            If BariType.Text = "保存バリを使用" Then CamType.Text = "3"
            Sstep.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Arrow navigation from CamDefocus works only without InnerFlag.
    ''' </summary>
    Private Sub CamDefocus_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CamDefocus.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If InnerFlag = 0 Then
            If KeyCode = 40 Then
                PreDefocus.Focus()
            ElseIf KeyCode = 38 Then
                Estep.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to PreDefocus. Every other key is passed to InpFloat and then marked handled, so
    ''' the text changes only through InpFloat.
    ''' </summary>
    Private Sub CamDefocus_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CamDefocus.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim kb, bs, yy2 As String
        kb = Chr(KeyAscii) : bs = Chr(&H8S) : yy2 = Chr(13)
        If kb = yy2 Then
            PreDefocus.Focus()
        Else
            Call InpFloat(CamDefocus, 12, kb, 1)
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' CamDefocusV, the per-step increment Cam_OK adds in ShiftMode 0, is committed when the field
    ''' loses focus.
    ''' </summary>
    Private Sub CamDefocus_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CamDefocus.LostFocus
        Dim yy1, yy2, yy3 As String

        TempText = ""

        CamDefocus.Text = VB6.Format(CamDefocus.Text, "@@@@@@@@@@@")
        CamDefocusV = Val(CamDefocus.Text)
    End Sub
    ''' <summary>
    ''' Up goes to InStart with InnerFlag, otherwise to the last surface field for the group count.
    ''' Keys other than the two arrows are marked handled.
    ''' </summary>
    Private Sub CamGaikei_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CamGaikei.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = 40 Then
            CamKaitenkaku.Focus()
        ElseIf KeyCode = 38 Then
            If InnerFlag = 1 Then
                InStart.Focus()
            Else
                If Gunsu = 2 Then Th2.Focus()
                If Gunsu = 4 Then Th3.Focus()
            End If
        Else
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter normalises the value. Zero shows as 0.000000, magnitudes of 100000 or more or below
    ''' 0.00001 use exponent form, and others get six decimals; the text is then right-aligned to 16
    ''' places and gaikei is stored. So 45.5 shows 45.500000 and 0.000002 shows 2.000000E-06.
    ''' </summary>
    Private Sub CamGaikei_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CamGaikei.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim yy1, yy2, bs As String
        bs = Chr(KeyAscii) : yy2 = Chr(13)
        If bs = yy2 Then
            Dim ER As Double
            TempText = ""

            ER = Val(CamGaikei.Text)

            If ER = 0 Then
                CamGaikei.Text = VB6.Format(ER, "0.000000")
            ElseIf System.Math.Abs(ER) >= 100000 Or System.Math.Abs(ER) < 1.0E-05 Then
                CamGaikei.Text = VB6.Format(ER, "0.000000E+00")
            Else
                CamGaikei.Text = VB6.Format(ER, "#####0.000000")
            End If

            CamGaikei.Text = VB6.Format(CamGaikei.Text, "@@@@@@@@@@@@@@@@")
            gaikei = Val(CamGaikei.Text)
            KeyAscii = 0 : CamKaitenkaku.Focus()
        Else

            Call InpFloat(CamGaikei, 15, bs, 1)

            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = 1
            CamGaikei.SelectAll()
        End If
    End Sub
    Private Sub CamKaitenkaku_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CamKaitenkaku.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = 40 Then
            Text2.Focus()
        ElseIf KeyCode = 38 Then
            CamGaikei.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Follows the same commit rules as CamGaikei but stores kaitenkaku; InpFloat gets 0 as its
    ''' last argument here instead of 1.
    ''' </summary>
    Private Sub CamKaitenkaku_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CamKaitenkaku.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim yy1, yy2, bs As String
        bs = Chr(KeyAscii) : yy1 = Chr(&H8S) : yy2 = Chr(13)
        If bs = yy2 Then
            Dim ER As Double
            TempText = ""
            ER = Val(CamKaitenkaku.Text)
            If ER = 0 Then
                CamKaitenkaku.Text = VB6.Format(ER, "0.000000")
            ElseIf System.Math.Abs(ER) >= 100000 Or System.Math.Abs(ER) < 1.0E-05 Then
                CamKaitenkaku.Text = VB6.Format(ER, "0.000000E+00")
            Else
                CamKaitenkaku.Text = VB6.Format(ER, "#####0.000000")
            End If

            CamKaitenkaku.Text = VB6.Format(CamKaitenkaku.Text, "@@@@@@@@@@@@@@@@")
            kaitenkaku = Val(CamKaitenkaku.Text)
            KeyAscii = 0 : Text2.Focus()
        Else
            Call InpFloat(CamKaitenkaku, 15, bs, 0)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = 1
            CamKaitenkaku.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' With InnerFlag the range is fixed, so arrows are ignored; otherwise they navigate only in
    ''' ShiftMode 0.
    ''' </summary>
    Private Sub Estep_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Estep.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If InnerFlag = 1 Then Exit Sub

        If ShiftMode = 0 Then
            If KeyCode = 40 Then
                CamDefocus.Focus()
            ElseIf KeyCode = 38 Then
                Sstep.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab pads the text and moves to CamDefocus; EstepV itself is set in Estep_Leave.
    ''' Typing is refused with a beep for a straight vari, whose range stays -5..NstepV+5, and a
    ''' minus sign is added only when the text is still empty.
    ''' </summary>
    Private Sub Estep_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Estep.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim kb, bs, yy2, yy3, yy4 As String
        kb = Chr(KeyAscii) : bs = Chr(&H8S) : yy2 = Chr(13) : yy3 = Chr(9)
        If kb = yy2 Or kb = yy3 Then
            TempText = ""
            Estep.Text = VB6.Format(Estep.Text, "@@@@@")
            KeyAscii = 0 : CamDefocus.Focus()
        Else
            If CamTypeV = 0 Then
                Beep()
                KeyAscii = 0
                Exit Sub
            End If
            Call InpInt(Estep, 4, kb)
            If kb = "-" And Estep.Text = "" Then
                Estep.Text = Estep.Text & kb
            End If
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = 1
            Estep.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Hides this dialog and shows CamShusei instead.
    ''' </summary>
    Private Sub GoBariHosei_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GoBariHosei.Click
        Me.Hide()
        CamShusei.Show()
    End Sub
    ''' <summary>
    ''' Left arrow (37) goes back to InStart; Down leads to Cam_OK.
    ''' </summary>
    Private Sub InEnd_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles InEnd.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = 40 Then
            Cam_OK.Focus()
        ElseIf KeyCode = 38 Then
            Th3.Focus()
        ElseIf KeyCode = 37 Then
            InStart.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab commits InEndV, the index Cam_OK uses for Th(InEndV) and the ER it saves.
    ''' </summary>
    Private Sub InEnd_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles InEnd.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim kb, bs, yy2, yy3, yy4 As String
        kb = Chr(KeyAscii) : bs = Chr(&H8S) : yy2 = Chr(13) : yy3 = Chr(9)
        If kb = yy2 Or kb = yy3 Then
            Dim ER As Double
            TempText = ""
            InEnd.Text = VB6.Format(InEnd.Text, "@@@@@")
            InEndV = Val(InEnd.Text)
            KeyAscii = 0 : Cam_OK.Focus()
        Else
            Call InpInt(InEnd, 3, kb)

            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = 1
            InEnd.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Right arrow (39) goes to InEnd.
    ''' </summary>
    Private Sub InStart_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles InStart.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = 40 Then
            Cam_OK.Focus()
        ElseIf KeyCode = 38 Then
            Th3.Focus()
        ElseIf KeyCode = 39 Then
            InEnd.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab commits InStartV; Cam_OK saves and overwrites Th(InStartV - 1) from it.
    ''' </summary>
    Private Sub InStart_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles InStart.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim kb, bs, yy2, yy3, yy4 As String
        kb = Chr(KeyAscii) : bs = Chr(&H8S) : yy2 = Chr(13) : yy3 = Chr(9)
        If kb = yy2 Or kb = yy3 Then
            TempText = ""
            InStart.Text = VB6.Format(InStart.Text, "@@@@@")
            InStartV = Val(InStart.Text)
            KeyAscii = 0 : InEnd.Focus()
        Else
            Call InpInt(InStart, 3, kb)

            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = 1
            InStart.SelectAll()
        End If
    End Sub
    Private Sub Nstep_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Nstep.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = 40 Then
            Cam_OK.Focus()
        ElseIf KeyCode = 38 Then
            Text2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab only pads the text; NstepV and DeltaThV are derived in Nstep_Leave.
    ''' </summary>
    Private Sub Nstep_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nstep.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim kb, bs, yy2, yy3, yy4 As String
        kb = Chr(KeyAscii) : bs = Chr(&H8S) : yy2 = Chr(13) : yy3 = Chr(9)
        If kb = yy2 Or kb = yy3 Then
            TempText = ""
            Nstep.Text = VB6.Format(Nstep.Text, "@@@@@")
            KeyAscii = 0 : Cam_OK.Focus()
        Else
            Call InpInt(Nstep, 4, kb)

            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = 1
            Nstep.SelectAll()
        End If
    End Sub
    Private Sub PreDefocus_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles PreDefocus.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = 40 Then
            Cam_OK.Focus()
        ElseIf KeyCode = 38 Then
            CamDefocus.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter goes to Cam_OK; other keys pass through InpFloat and are swallowed.
    ''' </summary>
    Private Sub PreDefocus_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles PreDefocus.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim kb, bs, yy2 As String
        kb = Chr(KeyAscii) : bs = Chr(&H8S) : yy2 = Chr(13)
        If kb = yy2 Then
            Cam_OK.Focus()
        Else
            Call InpFloat(PreDefocus, 12, kb, 1)
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' PreDefocusV is the start value of the ShiftMode 0 defocus accumulation.
    ''' </summary>
    Private Sub PreDefocus_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PreDefocus.LostFocus
        Dim yy1, yy2, yy3 As String

        TempText = ""

        PreDefocus.Text = VB6.Format(PreDefocus.Text, "@@@@@@@@@@@")
        PreDefocusV = Val(PreDefocus.Text)
    End Sub
    Private Sub Sstep_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Sstep.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = 40 Then
            Estep.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Follows the same rules as Estep: a beep and no edit for a straight vari, and a minus sign
    ''' only into empty text.
    ''' </summary>
    Private Sub Sstep_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Sstep.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim kb, bs, yy2, yy3, yy4 As String
        kb = Chr(KeyAscii) : bs = Chr(&H8S) : yy2 = Chr(13) : yy3 = Chr(9)
        If kb = yy2 Or kb = yy3 Then
            TempText = ""
            Sstep.Text = VB6.Format(Sstep.Text, "@@@@@")
            KeyAscii = 0 : Estep.Focus()
        Else
            If CamTypeV = 0 Then
                Beep()
                KeyAscii = 0
                Exit Sub
            End If
            Call InpInt(Sstep, 4, kb)
            If kb = "-" And Sstep.Text = "" Then
                Sstep.Text = Sstep.Text & kb
            End If
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = 1
            Sstep.SelectAll()
        End If
    End Sub
    Private Sub Text2_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Text2.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = 40 Then
            Nstep.Focus()
        ElseIf KeyCode = 38 Then
            CamKaitenkaku.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter goes to Nstep; other keys pass through InpFloat and are swallowed.
    ''' </summary>
    Private Sub Text2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim kb, bs, yy2 As String
        kb = Chr(KeyAscii) : bs = Chr(&H8S) : yy2 = Chr(13)
        If kb = yy2 Then
            Nstep.Focus()
        Else
            Call InpFloat(Text2, 12, kb, 1)
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' Only pads Text2; Nstep_Leave reads it through Val to derive DeltaThV.
    ''' </summary>
    Private Sub Text2_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text2.LostFocus
        Dim yy1, yy2, yy3 As String

        TempText = ""

        Text2.Text = VB6.Format(Text2.Text, "@@@@@@@@@@@")
    End Sub
    Private Sub Th1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Th1.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = 40 Then
            Th2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab commits Th1V and moves to Th2.
    ''' </summary>
    Private Sub Th1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Th1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim kb, bs, yy2, yy3, yy4 As String
        kb = Chr(KeyAscii) : bs = Chr(&H8S) : yy2 = Chr(13) : yy3 = Chr(9)
        If kb = yy2 Or kb = yy3 Then
            TempText = ""
            Th1.Text = VB6.Format(Th1.Text, "@@@@@")
            Th1V = Val(Th1.Text)
            KeyAscii = 0 : Th2.Focus()
        Else
            Call InpInt(Th1, 4, kb)

            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = 1
            Th1.SelectAll()
        End If
    End Sub
    Private Sub Th2_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Th2.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = 40 Then
            If Gunsu = 2 Then CamGaikei.Focus()
            If Gunsu = 4 Then Th3.Focus()
        ElseIf KeyCode = 38 Then
            If Gunsu = 4 Then Th1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter commits Th2V and moves to CamGaikei for two groups or to Th3 for four groups.
    ''' </summary>
    Private Sub Th2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Th2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Gdata, kb, bs, yy2, yy3, yy4, ADATA As String
        kb = Chr(KeyAscii) : bs = Chr(&H8S) : yy2 = Chr(13)
        If kb = yy2 Or kb = yy3 Then
            TempText = ""
            Th2.Text = VB6.Format(Th2.Text, "@@@@@")
            Th2V = Val(Th2.Text)
            If Gunsu = 2 Then
                CamGaikei.Focus()
            ElseIf Gunsu = 4 Then
                Th3.Focus()
            End If
        Else
            Call InpInt(Th2, 4, kb)

            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = 1
            Th2.SelectAll()
        End If
    End Sub
    Private Sub Th3_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Th3.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        If KeyCode = 40 Then
            If InnerFlag = 1 Then
                InStart.Focus()
            Else
                CamGaikei.Focus()
            End If
        ElseIf KeyCode = 38 Then
            If Gunsu = 4 Then Th2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter commits Th3V; the next field is InStart with InnerFlag, otherwise CamGaikei.
    ''' </summary>
    Private Sub Th3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Th3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim kb, bs, yy2, yy3, yy4 As String
        kb = Chr(KeyAscii) : bs = Chr(&H8S) : yy2 = Chr(13)
        If kb = yy2 Or kb = yy3 Then
            TempText = ""
            Th3.Text = VB6.Format(Th3.Text, "@@@@@")
            Th3V = Val(Th3.Text)
            KeyAscii = 0
            If InnerFlag = 1 Then
                InStart.Focus()
            Else
                CamGaikei.Focus()
            End If
        Else
            Call InpInt(Th3, 3, kb)

            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = 1
            Th3.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Applies the same mapping as BariType_TextChanged when the selected index changes.
    ''' </summary>
    Private Sub BariType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BariType.SelectedIndexChanged
        If BariType.Text = "直線バリを生成" Then
            CamType.Text = "0"
            BariType.ForeColor = System.Drawing.Color.Black : CamTypeV = 0
        End If
        If BariType.Text = "既存直線バリを使用" Then CamType.Text = "1"
        If BariType.Text = "補正バリを使用" Then CamType.Text = "2"
        If BariType.Text = "保存バリを使用" Then CamType.Text = "3"
        CamTypeV = Val(CamType.Text)
    End Sub
    ''' <summary>
    ''' For four groups, Text1 shows the current spacing Th(Th1V) that the step value moves, in
    ''' exponent form above 100000 or below 0.00001 in magnitude. Leaving also resets the vari
    ''' choice to straight and the range to -5..NstepV+5.
    ''' </summary>
    Private Sub Th1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Th1.Leave
        TempText = ""
        Th1.Text = VB6.Format(Th1.Text, "@@@@@")
        Th1V = Val(Th1.Text)

        If Gunsu = 4 Then
            Dim RR1 As Double
            Dim bbb As String

            RR1 = Th(Th1V)
            If System.Math.Abs(RR1) > 100000 Or System.Math.Abs(RR1) < 1.0E-05 Then
                bbb = VB6.Format(RR1, "0.0000E+00")
            Else
                bbb = VB6.Format(RR1, "#####0.0000")
            End If


            Text1.Text = VB6.Format(bbb, "@@@@@@@@@@@@")
        End If
        BariType.Text = BariType.Items(0)
        BariType.Visible = True
        Sstep.Text = "   -5"
        SstepV = Val(Sstep.Text)
        ' NstepV + 5 is assigned as a number, converted to text under Option Strict Off and then
        ' right-aligned, so NstepV 40 gives EstepV 45.
        Estep.Text = NstepV + 5
        Estep.Text = VB6.Format(Estep.Text, "@@@@@")
        EstepV = Val(Estep.Text)
    End Sub
    Private Sub Th1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Th1.Click
        Th1.SelectAll()
    End Sub
    Private Sub Th1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Th1.Enter
        Th1.Tag = Th1.Text
        Th1.SelectAll()
    End Sub
    ''' <summary>
    ''' Escape (27) restores the text that Enter saved in Tag.
    ''' </summary>
    Private Sub Th1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Th1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        If KeyCode = 27 Then
            Th1.Text = Th1.Tag
            Th1.SelectAll()
        End If
    End Sub
    Private Sub Th2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Th2.Click
        Th2.SelectAll()
    End Sub
    Private Sub Th2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Th2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        If KeyCode = 27 Then
            Th2.Text = Th2.Tag
            Th2.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' For two groups, Text1 shows Th(0) as the start value instead of Th(Th1V).
    ''' </summary>
    Private Sub Th2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Th2.Leave
        TempText = ""
        Th2.Text = VB6.Format(Th2.Text, "@@@@@")
        Th2V = Val(Th2.Text)
        If Gunsu = 2 Then
            Dim RR1 As Double
            Dim bbb As String

            RR1 = Th(0)
            If System.Math.Abs(RR1) > 100000 Or System.Math.Abs(RR1) < 1.0E-05 Then
                bbb = VB6.Format(RR1, "0.0000E+00")
            Else
                bbb = VB6.Format(RR1, "#####0.0000")
            End If


            Text1.Text = VB6.Format(bbb, "@@@@@@@@@@@@")
        End If

        BariType.Text = BariType.Items(0)
        Sstep.Text = "   -5"
        SstepV = Val(Sstep.Text)
        Estep.Text = NstepV + 5
        Estep.Text = VB6.Format(Estep.Text, "@@@@@")
        EstepV = Val(Estep.Text)
    End Sub
    Private Sub Th2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Th2.Enter
        Th2.Tag = Th2.Text
        Th2.SelectAll()
    End Sub
    Private Sub Th3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Th3.Click
        Th3.SelectAll()
    End Sub
    Private Sub Th3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Th3.Enter
        Th3.Tag = Th3.Text
        Th3.SelectAll()
    End Sub
    ''' <summary>
    ''' BariType is reset only without InnerFlag, so a choice made for the InnerFlag path survives
    ''' leaving Th3; the range is reset in both cases.
    ''' </summary>
    Private Sub Th3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Th3.Leave
        TempText = ""
        Th3.Text = VB6.Format(Th3.Text, "@@@@@")
        Th3V = Val(Th3.Text)
        If InnerFlag = 0 Then BariType.Text = BariType.Items(0)
        Sstep.Text = "   -5"
        SstepV = Val(Sstep.Text)
        Estep.Text = NstepV + 5
        Estep.Text = VB6.Format(Estep.Text, "@@@@@")
        EstepV = Val(Estep.Text)
        Dim RR As Double
        Dim AAA As String

    End Sub
    Private Sub InStart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InStart.Click
        InStart.SelectAll()
    End Sub
    Private Sub InStart_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InStart.Enter
        InStart.Tag = InStart.Text
        InStart.SelectAll()
    End Sub
    Private Sub InStart_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles InStart.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        If KeyCode = 27 Then
            InStart.Text = InStart.Tag
            InStart.SelectAll()
        End If
    End Sub
    Private Sub InStart_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InStart.Leave
        TempText = ""
        InStart.Text = VB6.Format(InStart.Text, "@@@@@")
        InStartV = Val(InStart.Text)
    End Sub
    Private Sub InEnd_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles InEnd.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        If KeyCode = 27 Then
            InEnd.Text = InEnd.Tag
            InEnd.SelectAll()
        End If
    End Sub
    Private Sub InEnd_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles InEnd.Leave
        TempText = ""
        InEnd.Text = VB6.Format(InEnd.Text, "@@@@@")
        InEndV = Val(InEnd.Text)
    End Sub
    Private Sub Sstep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Sstep.Click
        Sstep.SelectAll()
    End Sub
    Private Sub Sstep_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Sstep.Enter
        Sstep.Tag = Sstep.Text
        Sstep.SelectAll()
    End Sub
    Private Sub Sstep_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Sstep.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        If KeyCode = 27 Then
            Sstep.Text = Sstep.Tag
            Sstep.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Clamps the start step to -5..1445.
    ''' </summary>
    Private Sub Sstep_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Sstep.Leave
        TempText = ""
        Sstep.Text = VB6.Format(Sstep.Text, "@@@@@")
        SstepV = Val(Sstep.Text)

        If SstepV < -5 Then
            SstepV = -5
            Sstep.Text = "   -5"
            Beep()
        ElseIf SstepV > 1445 Then
            SstepV = 1445
            Sstep.Text = " 1445"
            Beep()
        End If

        ' For a vari that is not straight, PreDefocus takes the Dstep of the step just before the
        ' start, so Cam_OK's accumulation continues from it; SstepV 10 uses Dstep(9).
        If CamTypeV <> 0 Then
            PreDefocusV = Dstep(SstepV - 1)
            PreDefocus.Text = VB6.Format(PreDefocusV, "#####0.0000")
            PreDefocus.Text = VB6.Format(PreDefocus.Text, "@@@@@@@@@@@")
        End If

    End Sub
    Private Sub Estep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Estep.Click
        Estep.SelectAll()
    End Sub
    Private Sub Estep_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Estep.Enter
        Estep.Tag = Estep.Text
        Estep.SelectAll()
    End Sub
    Private Sub Estep_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Estep.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        If KeyCode = 27 Then
            Estep.Text = Estep.Tag
            Estep.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' Clamps the end step to -5..1445 like Sstep. If EstepV ends below SstepV, the loop in Cam_OK
    ''' writes no rows.
    ''' </summary>
    Private Sub Estep_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Estep.Leave
        TempText = ""
        Estep.Text = VB6.Format(Estep.Text, "@@@@@")
        EstepV = Val(Estep.Text)
        If EstepV < -5 Then
            EstepV = -5
            Estep.Text = "   -5"
            Beep()
        ElseIf EstepV > 1445 Then
            EstepV = 1445
            Estep.Text = " 1445"
            Beep()
        End If
    End Sub
    Private Sub Nstep_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nstep.Click
        Nstep.SelectAll()
    End Sub
    Private Sub Nstep_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nstep.Enter
        Nstep.Tag = Nstep.Text
        Nstep.SelectAll()
    End Sub
    Private Sub Nstep_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Nstep.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        If KeyCode = 27 Then
            Nstep.Text = Nstep.Tag
            Nstep.SelectAll()
        End If
    End Sub
    ''' <summary>
    ''' A step count outside 1..1440 falls back to 1.
    ''' </summary>
    Private Sub Nstep_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Nstep.Leave
        TempText = ""
        Nstep.Text = VB6.Format(Nstep.Text, "@@@@@")
        NstepV = Val(Nstep.Text)
        If (NstepV < 1) Or (NstepV > 1440) Then
            NstepV = 1
            Nstep.Text = "    1"
            Nstep.Text = VB6.Format(Nstep.Text, "@@@@@")
        End If

        ' DeltaThV spreads the difference between Text2 and Text1 over the steps: Text1 10, Text2
        ' 30 and NstepV 40 give 0.5, shown with seven decimals. Exactly 0 falls under the
        ' below-0.00001 rule and shows in exponent form.
        DeltaThV = (Val(Text2.Text) - Val(Text1.Text)) / NstepV
        Dim RR1 As Double
        Dim bbb As String

        RR1 = DeltaThV
        If System.Math.Abs(RR1) > 100000 Or System.Math.Abs(RR1) < 1.0E-05 Then
            bbb = VB6.Format(RR1, "0.0000000E+00")
        Else
            bbb = VB6.Format(RR1, "#####0.0000000")
        End If


        DeltaTh1.Text = VB6.Format(bbb, "@@@@@@@@@@@@@@")


        StepDeltaLabel.Visible = True
        DeltaTh1.Visible = True

        BariType.Text = BariType.Items(0)
        Sstep.Text = "   -5"
        SstepV = Val(Sstep.Text)
        Estep.Text = NstepV + 5
        Estep.Text = VB6.Format(Estep.Text, "@@@@@")
        EstepV = Val(Estep.Text)

    End Sub
    ''' <summary>
    ''' Commits gaikei, one factor of ArcLen and Ds in Cam_OK, and resets the vari choice and the
    ''' range as the other Leave handlers do.
    ''' </summary>
    Private Sub CamGaikei_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CamGaikei.Leave
        TempText = ""
        CamGaikei.Text = VB6.Format(CamGaikei.Text, "@@@@@@@@@@@@@@@@")
        gaikei = Val(CamGaikei.Text)
        BariType.Text = BariType.Items(0)
        Sstep.Text = "   -5"
        SstepV = Val(Sstep.Text)
        Estep.Text = NstepV + 5
        Estep.Text = VB6.Format(Estep.Text, "@@@@@")
        EstepV = Val(Estep.Text)
    End Sub
    Private Sub CamGaikei_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CamGaikei.Click
        CamGaikei.SelectAll()
    End Sub
    Private Sub CamGaikei_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CamGaikei.Enter
        CamGaikei.Tag = CamGaikei.Text
        CamGaikei.SelectAll()
    End Sub
    Private Sub CamGaikei_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CamGaikei.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        If KeyCode = 27 Then
            CamGaikei.Text = CamGaikei.Tag
            CamGaikei.SelectAll()
        End If
    End Sub
    Private Sub CamKaitenkaku_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CamKaitenkaku.Click
        CamKaitenkaku.SelectAll()
    End Sub
    Private Sub CamKaitenkaku_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CamKaitenkaku.Enter
        CamKaitenkaku.Tag = CamKaitenkaku.Text
        CamKaitenkaku.SelectAll()
    End Sub
    ''' <summary>
    ''' Commits kaitenkaku, the other factor of ArcLen, with the same resets.
    ''' </summary>
    Private Sub CamKaitenkaku_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CamKaitenkaku.Leave
        TempText = ""
        CamKaitenkaku.Text = VB6.Format(CamKaitenkaku.Text, "@@@@@@@@@@@@@@@@")
        kaitenkaku = Val(CamKaitenkaku.Text)
        BariType.Text = BariType.Items(0)
        Sstep.Text = "   -5"
        SstepV = Val(Sstep.Text)
        Estep.Text = NstepV + 5
        Estep.Text = VB6.Format(Estep.Text, "@@@@@")
        EstepV = Val(Estep.Text)
    End Sub
    Private Sub CamKaitenkaku_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CamKaitenkaku.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim ShiftKey As Short = eventArgs.KeyData \ &H10000

        If KeyCode = 27 Then
            CamKaitenkaku.Text = CamKaitenkaku.Tag
            CamKaitenkaku.SelectAll()
        End If
    End Sub
End Class
