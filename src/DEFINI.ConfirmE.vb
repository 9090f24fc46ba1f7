' Checks the lens table on the MIVIRO form and recomputes paraxial system data from it, in an
' interactive routine (ConfirmE) and an optimization routine (ConfirmEoptim), plus helpers that
' turn numbers into fixed-width text. ConfirmE hides the Lens grid, loads input through
' ComAnalysis and checks the surface count. It then runs GaussA, Parax and Nodp in that order,
' since Parax takes the four values GaussA returns. Results go to ComAnalysis system fields, to
' per-surface conversion and display, and to row colouring, and the grid is shown again on every
' exit path. Cferror reports the outcome: 0 for success, 1 for bad data or a runtime error, 999
' for the surface limit.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module DEFINI
    '
    Public Sub ConfirmE(ByRef CheckPower As Object, ByRef Cferror As Object)

        '他フォームのコントロールの使用可・不可
        '他フォーム（MIVIRO）は非表示
        On Error GoTo ERROR_Renamed
        ' The grid stays disabled and hidden while the data is read and recalculated; each exit
        ' below turns it back on.
        MIVIRO.Controls("Lens").Enabled = False
        MIVIRO.Controls("Lens").Visible = False
        '
        Cferror = 0
        ' YugenFlag is reset here so that a value from an earlier call cannot survive; only the
        ' object-distance test below sets it to 1.
        YugenFlag = 0
        'アナライズウィンドウ　入力データ読込
        ComAnalysis.CalEditForPikups()

        'ゴースト用のRn・面間隔配列作成
        ComAnalysis.RnReform()
        'xth・nd・vd2・nf・ng・xrの配列要素数を指定
        ComAnalysis.CalEditForSolves()

        '配列要素数
        Msurf = MIVIRO.Lens.RowCount - 1
        '配列要素数　0(Obj面)--->>Msurf(Ima面)
        '
        If Msurf < 2 Then
            ' This branch is reached when the grid has fewer than three rows, e.g. RowCount 2
            ' gives Msurf 1; the message language follows ComAnalysis.Language.
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Invalid lens data. ", MsgBoxStyle.Exclamation, "Check lens data.")
            Else
                MsgBox("レンズデータが不適切です。", MsgBoxStyle.Exclamation, "レンズデータチェック")
            End If
            MIVIRO.Controls("Lens").Enabled = True
            Cferror = 1
            MIVIRO.Controls("Lens").Enabled = True
            MIVIRO.Controls("Lens").Visible = True
            Exit Sub
        End If

        '2011/11/14
        'MsurfでのRn・面間隔
        Dim m As Short
        Dim nn As Short
        Dim ycap As Double
        Dim ycth As Double
        Dim ycrn As Double
        Dim ycd As Double
        Dim xnd6 As Double
        Dim ycfp As Double
        Dim ycsx As Double
        Dim xcd As Double
        Dim ycbp As Double
        Dim xad As Double
        Dim pupilPos As Double
        Dim sysBfl As Double
        Dim pupilPosF As Double
        Dim ycex As Double
        Dim nodpFlag As Short
        ' For each wavelength 1..Nwave, the last surface (Msurf) takes the Rn of the surface
        ' before it, both in the array and in grid column 5+m.
        For m = 1 To Nwave
            Rn(Msurf, m) = Rn(Msurf - 1, m)
            MIVIRO.Lens.Item(5 + m, Msurf).Value = LenDot6format(Rn(Msurf - 1, m))
        Next m

        'パラキシャル量の計算とMsurfでのRn・面間隔
        Call GaussA(1, Msurf - 1, 1, ycap, ycth, ycrn, ycd)

        ' Th(0) is tested as a number, e.g. 500 or -100 sets YugenFlag to 1, while 0 or 1E10
        ' leaves it 0.
        If Th(0) <> 0 And Th(0) < 10 ^ 8 Then
            YugenFlag = 1
        End If

        ' Parax receives ycap, ycth, ycrn and ycd exactly as GaussA left them, so GaussA must run
        ' first.
        Call Parax(FNP(0), SNP(0), Efl(0), FF(0), BF(0), Bt(0), BETA(0), ycap, ycth, ycrn, ycd)

        'Object面の情報
        Call Nodp(1, Msurf - 1, 1, Th(0), xnd6, ycfp, ycsx, xcd, ycbp, xad, pupilPos, sysBfl, pupilPosF, ycex, nodpFlag)
        ' Nodp has filled xad, ycfp, ycsx and sysBfl; xad then replaces the Efl(0) that Parax
        ' wrote.
        ComAnalysis.ParaClap(nn)

        '焦点位置をEFL位置へセット
        Efl(0) = xad

        '*** Lite版機能制限 CHAPTER 5 面数
        If DemoFlag <> 0 And Msurf - 1 > DemoLimLensNbr2 Then
            ' The limit counts Msurf-1, the rows between object and image; e.g. DemoLimLensNbr2 of
            ' 10 rejects 11 or more when DemoFlag is nonzero. Cferror 999 sets this case apart
            ' from the error code 1.
            If ComAnalysis.Language = "ENG" Then
                Dim ss As String
                ss = "Lite Edition is restricted within "
                ss = ss & DemoLimLensNbr2 & " number of surfaces ."
                MsgBox(ss, 0 + 0, AppName)
            Else
                Dim ss As String
                ss = "Lite版の機能は"
                ss = ss & DemoLimLensNbr2 & "面以内に制限されています。"
                MsgBox(ss, 0 + 0, AppName)
            End If
            Cferror = 999
            MIVIRO.Controls("Lens").Enabled = True
            MIVIRO.Controls("Lens").Visible = True
            Exit Sub
        End If

        '－－－－画面表示データ作製－－－－
        ComAnalysis.SysMagSetIni()

        ComAnalysis.ParaClap(0)
        ComAnalysis.SysObj = Th(0) 'xth

        ComAnalysis.SysBack = sysBfl 'BACKFOCUS (SYSTEM BFL)
        ComAnalysis.SysFnp = ycfp
        ComAnalysis.SysSnp = ycsx
        ComAnalysis.SysEFL = xad

        '射出瞳までの距離の計算
        ComAnalysis.SysExr = 10 ^ 15
        ' SysExr keeps 10^15 when SysBack is 0, so that no division by zero occurs; e.g. PAY 2,
        ' SysBack 50 and ExtPupil 10 give |2*(50-10)/50| = 1.6.
        If ComAnalysis.SysBack <> 0 Then
            ComAnalysis.SysExr = ComAnalysis.PAY(Msurf - 1) * (ComAnalysis.SysBack - ComAnalysis.ExtPupil) / ComAnalysis.SysBack
            ComAnalysis.SysExr = Math.Abs(ComAnalysis.SysExr)
        End If

        '２－１．エントリーシート データ変換
        For m = 0 To Msurf
            ' Every row from the object (0) to the image (Msurf) is converted, after the system
            ' fields above are set.
            setCAcom(m)
            SetSPcom(m)
        Next m

        '==================================================================
        MIVIRO.Controls("Lens").Enabled = True
        MIVIRO.Controls("Lens").Visible = True

        ComAnalysis.MojiEfl = ""
        Call DispPxtMain()
        Cursor.Current = Cursors.Default

        MIVIRO.Controls("Lens").Enabled = True
        MIVIRO.Controls("Lens").Visible = True
        'カラム　ソートモード変更
        Dim lms As DataGridViewColumn
        ' Making the columns unsortable keeps clicking a header from reordering rows, whose index
        ' the loops treat as the surface number.
        For Each lms In MIVIRO.Lens.Columns
            lms.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        'グリッド　背景色変更
        Dim ccolor As String
        ' Column 4 decides the colour: "AIR" leaves the row white, and any other text makes it
        ' light yellow.
        For m = 0 To MIVIRO.Lens.RowCount - 1
            ccolor = MIVIRO.Lens.Item(4, m).Value

            MIVIRO.Lens.Rows(m).DefaultCellStyle.BackColor = Color.White
            If ccolor <> "AIR" Then
                MIVIRO.Lens.Rows(m).DefaultCellStyle.BackColor = Color.LightYellow
            End If
        Next
        Exit Sub


ERROR_Renamed:
        ' Any runtime error in ConfirmE lands here. It closes file number 9, sets Cferror to 1,
        ' restores the cursor and the grid, and recolours the rows without raising the error
        ' again.
        FileClose(9)
        Cferror = 1
        Cursor.Current = Cursors.Default
        MIVIRO.Controls("Lens").Enabled = True
        MIVIRO.Controls("Lens").Visible = True
        'グリッド　背景色変更
        For m = 0 To MIVIRO.Lens.RowCount - 1
            ccolor = MIVIRO.Lens.Item(4, m).Value

            MIVIRO.Lens.Rows(m).DefaultCellStyle.BackColor = Color.White
            If ccolor <> "AIR" Then
                MIVIRO.Lens.Rows(m).DefaultCellStyle.BackColor = Color.LightYellow
            End If
        Next
        Exit Sub

    End Sub

    ''' <summary>
    ''' This routine follows the same GaussA, Parax, Nodp order as ConfirmE and uses the Optim
    ''' variants. It has no error handler, grid hiding, row-count check, Rn copy, surface limit or
    ''' DispPxtMain call. Msurf is used as it stands, not re-read from the grid.
    ''' </summary>
    Public Sub ConfirmEoptim(ByRef CheckPower As Object, ByRef Cferror As Object)

        '最適化処理　レンズデータチェック

        Cferror = 0
        YugenFlag = 0

        'アナライズウィンドウ　入力データ読込
        ComAnalysis.CalcForPikups()

        '===INPUT DATA READOUT 2=====
        'xth・nd・vd2・nf・ng・xrの配列要素数を指定
        ComAnalysis.CalcForSolves()
        Dim m As Short
        Dim nn As Short
        Dim ycap As Double
        Dim ycth As Double
        Dim ycrn As Double
        Dim ycd As Double
        Dim xnd6 As Double
        Dim ycfp As Double
        Dim ycsx As Double
        Dim xcd As Double
        Dim ycbp As Double
        Dim xad As Double
        Dim pupilPos As Double
        Dim sysBfl As Double
        Dim pupilPosF As Double
        Dim ycex As Double
        Dim nodpFlag As Short
        Call GaussA(1, Msurf - 1, 1, ycap, ycth, ycrn, ycd)

        If Th(0) <> 0 And Th(0) < 10 ^ 8 Then
            YugenFlag = 1
        End If


        Call Parax(FNP(0), SNP(0), Efl(0), FF(0), BF(0), Bt(0), BETA(0), ycap, ycth, ycrn, ycd)
        'Object面の情報
        Call Nodp(1, Msurf - 1, 1, Th(0), xnd6, ycfp, ycsx, xcd, ycbp, xad, pupilPos, sysBfl, pupilPosF, ycex, nodpFlag)
        ComAnalysis.ParaClapOptim(nn)

        '焦点位置をEFL位置へセット
        Efl(0) = xad

        '画面表示データ作製
        '======================================
        ComAnalysis.SysMagSetIni()
        ComAnalysis.ParaClapOptim(0)
        ComAnalysis.SysObj = Th(0) 'xth
        ComAnalysis.SysBack = sysBfl 'BACKFOCUS (SYSTEM BFL)
        ComAnalysis.SysFnp = ycfp
        ComAnalysis.SysSnp = ycsx
        ComAnalysis.SysEFL = xad

        '射出瞳までの距離の計算
        ComAnalysis.SysExr = 10 ^ 15
        If ComAnalysis.SysBack <> 0 Then
            ComAnalysis.SysExr = ComAnalysis.PAY(Msurf - 1) * (ComAnalysis.SysBack - ComAnalysis.ExtPupil) / ComAnalysis.SysBack
            ComAnalysis.SysExr = Math.Abs(ComAnalysis.SysExr)
        End If

        '２－１．エントリーシート データ変換
        For m = 0 To Msurf
            setCAcomOptim(m)
            SetSPcomOptim(m)
        Next m

        'カラー
        Dim ccolor As String
        For m = 0 To MIVIRO.Lens.RowCount - 1
            ccolor = MIVIRO.Lens.Item(4, m).Value

            MIVIRO.Lens.Rows(m).DefaultCellStyle.BackColor = Color.White
            If ccolor <> "AIR" Then
                MIVIRO.Lens.Rows(m).DefaultCellStyle.BackColor = Color.LightYellow
            End If
        Next

    End Sub

    '   Subroutine
    '---------------------
    Public Sub Conv1355(ByRef xstr As String, ByRef V As Double)
        '  'Hensuu tuusin

        If Math.Abs(V) < 9999.99999 Then
            ' Values below 9999.99999 in magnitude get five decimals, e.g. 12.345 gives
            ' "12.34500".
            xstr = VB6.Format(V, "####0.00000")
        End If

        ' Larger values switch to exponent form, e.g. 12345.6 gives "1.2346E+04".
        If Math.Abs(V) >= 9999.99999 Then
            xstr = VB6.Format(V, "0.0000E+00")
        End If
        ' The thirteen @ placeholders right-align the text in 13 characters, so "12.34500" gets
        ' five leading spaces.
        xstr = VB6.Format(xstr, "@@@@@@@@@@@@@")

    End Sub
    '   Subroutine
    Public Sub Conv1356(ByRef xstr As Object, ByRef V As Object)
        '
        ' 小数点以下６桁
        '
        If Math.Abs(V) < 9999.99999 Then
            ' This is the same scheme as Conv1355 with six decimals, e.g. 1.5 gives "1.500000".
            xstr = VB6.Format(V, "####0.000000")
        End If

        If Math.Abs(V) >= 9999.99999 Then
            xstr = VB6.Format(V, "0.0000E+00")
        End If
        xstr = VB6.Format(xstr, "@@@@@@@@@@@@@")

    End Sub
    Public Sub Conv166New(ByRef Moji As Object, ByRef V As Object)

        ' Zero is handled first so that the small-value test below does not put it in exponent
        ' form.
        If V = 0.0 Then
            Moji = String.Format("{0,16:0.000000}", V)
        ElseIf Math.Abs(V) >= 10 ^ 5 Or Math.Abs(V) <= 10 ^ -5 Then
            Moji = String.Format("{0,16:0.0000E+00}", V)
        Else
            Moji = String.Format("{0,16:0.000000}", V)
        End If

    End Sub
    Public Sub Conv16_6(ByRef Moji As Object, ByRef num As Object)

        'Conversion of "num" into 16 letters (Max. 6 decimal places)

        If Math.Abs(num) >= 9999999.99999 Then
            ' The exponent switch starts only at 9999999.99999, e.g. 1E8 gives "1.00000E+08" and
            ' 42 gives "42.000000".
            Moji = VB6.Format(num, "0.00000E+00")
        Else
            Moji = VB6.Format(num, "########0.000000")
        End If
        ' The sixteen @ placeholders right-align the result in 16 characters.
        Moji = VB6.Format(Moji, "@@@@@@@@@@@@@@@@")
    End Sub
End Module
