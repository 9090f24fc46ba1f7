' Shows the loaded observation data and its fitted values as a text table, drawn as one string
' onto the DrawH surface. It also swaps places with the AspG window: loading this form takes
' AspG's position and closes AspG, and the PlotDisp button closes this form and reopens AspG. Load
' and every activation redraw the table, using PrintNumeric when AspSplineMode is 0 and
' PrintNumeric2 when it is 1; any other mode leaves the surface untouched. Both printers read the
' shared DEFINI arrays for steps 1 to NOBS and the Asp* settings. PrintNumeric2 also reads the
' step range and variable names from the AspFit2 form and may read a spline table from the
' SplineBuilded file.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class AspH
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns to the AspG view: this form closes first, then AspG is made topmost and shown again,
    ''' undoing the close done in AspH_Load.
    ''' </summary>
    Public Sub PlotDisp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PlotDisp.Click
        Dim Index As Short = PlotDisp.GetIndex(eventSender)

        Close()
        AspG.TopMost = True
        AspG.Show()
    End Sub
    ''' <summary>
    ''' Redraws on every activation, not only on load, so the table picks up any change to the
    ''' shared mode, flags or data made while another window had focus.
    ''' </summary>
    Private Sub AspH_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If AspSplineMode = 0 Then
            Call PrintNumeric()
        ElseIf AspSplineMode = 1 Then
            Call PrintNumeric2()
        End If
    End Sub
    Private Sub AspH_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' AspG's position is copied before AspG is closed below, so this form opens where AspG
        ' was; the fixed 500 by 700 size does not bound the table, which enlarges DrawH instead.
        Me.Top = AspG.Top
        Me.Left = AspG.Left
        Me.Width = 500
        Me.Height = 700
        AspG.Close()
        TopMost = True
        If AspSplineMode = 0 Then
            Call PrintNumeric()
        ElseIf AspSplineMode = 1 Then
            Call PrintNumeric2()
        End If

    End Sub
    Private Sub AspH_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
    End Sub
    ''' <summary>
    ''' Builds the whole table as one string (title line, range line, header, then one row per step
    ''' from 1 to NOBS) and draws it once. AspPlotFlag 1 adds YdataIni and YdataIni minus Ydata, and
    ''' AspPlotFlag 2 adds YdataSol and YdataSol minus Ydata.
    ''' </summary>
    Private Sub PrintNumeric()
        Dim H1, UA As Double
        Dim UB As Double
        Dim stX, stY As String
        Dim I As Short

        Dim g1 As System.Drawing.Graphics 'オブジェクトグラフィック変数宣言
        Dim p1 As Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim myBrush As New SolidBrush(Color.Black)
        Dim fsize As New SizeF         '文字列の大きさ

        Dim X, Y, W As Single
        Dim stt As String
        g1 = AutoGraphics(DrawH) '描画先をに設定()
        g1.Clear(Color.White)   'すべてをクリア

        fsize = g1.MeasureString("ABCDEFGHIJKLMNOP", p1)
        Dim X0 As Double = fsize.Width  '文字の横幅
        Dim H0 As Double = fsize.Height '文字の高さ
        Dim SP As Double = H0
        Dim WW As Double
        ' The height allows 1.5 line heights per step: with NOBS 100 and a 14-pixel line, DrawH is
        ' raised to at least 2100 pixels. DrawH is only ever enlarged here, never shrunk.
        WW = SP * NOBS * 1.5


        If WW >= DrawH.Height Then DrawH.Height = WW


        ' The width allows 12 times the measured width of the 16-character sample string.
        W = X0 * 12 '広さ確認
        If W >= DrawH.Width Then DrawH.Width = W                  '2015.01

        '   初版を埋める
        stt = ""
        ' When AspgControlOption is 2 or 4 the title stays empty, but the line break before the
        ' range line is still added, so the table then begins with a blank line.
        stX = ""
        '   スプライン近似対話表示制御オプション
        If (AspgControlOption = 2) Or (AspgControlOption = 4) Then

        Else
            stX = DEFINI.Asp_Title
        End If
        stt = stt & stX

        '   評価範囲
        stX = "評価区間 ステップ" & Str(AspStepSV) & "-" & Str(AspStepEV) & _
        "（全区間 " & Str(1) & "-" & Str(NOBS) & "）"

        stY = stX

        stt = stt & vbCrLf & stX

        If AspD3data = 1 Then
            If AspPlotFlag = 0 Then
                stX = "ステップ" & "         データx" & "          データy "
            ElseIf AspPlotFlag = 1 Then
                stX = "ステップ" & "         データx" & "          データy" & "          初期F(x)" & "  初期F(x)- ﾃﾞｰﾀY"
            ElseIf AspPlotFlag = 2 Then
                stX = "ステップ" & "         データx" & "          データy" & "          初期F(x)" & "         近似F(x)" & "  近似F(x)- ﾃﾞｰﾀy"
            End If
        ElseIf AspD3data = 2 Then
            '   初期データ名称設計
            Dim AspVar As String
            Dim AspVar2 As String
            AspVar = "x1" 'x変数タイトルの初期設定
            If AspFuncVar <> "" Then
                AspVar = AspFuncVar 'x変数タイトルの変更
            End If

            AspVar2 = "x2" 'x変数タイトルの初期設定
            If AspFuncVar2 <> "" Then
                AspVar2 = AspFuncVar2 'x変数タイトルの変更
            End If


            ' LSet pads or cuts each variable name to exactly 4 characters, so "x1" becomes "x1"
            ' plus two spaces and "temperature" becomes "temp", keeping the header width fixed.
            stX = "ステップ" & "       データ" & LSet(AspVar, 4)
            stX = stX & "       データ" & LSet(AspVar2, 4)
            stX = stX & "          F測定値" & "          F関数値" & "      F()- 測定値"
        End If


        stt = stt & vbCrLf & stX


        '  Print numeric data for 平準化ｙの補正
        For I = 1 To DEFINI.NOBS

            ' 計算ステップ表示
            stX = I
            ' The @ placeholders right-align the text in a fixed width, here 8 characters, so step
            ' 1 becomes seven spaces then "1".
            stX = VB6.Format(stX, "@@@@@@@@")
            stt = stt & vbCrLf & stX

            ' Each value is formatted twice: first in scientific notation with six decimals, then
            ' padded to 17 characters. For example, 1234.5 becomes 1.234500E+03 preceded by five
            ' spaces.
            stX = VB6.Format(DEFINI.Xdata(I), "0.000000E+00")
            stX = VB6.Format(stX, "@@@@@@@@@@@@@@@@@")
            stt = stt & stX

            If AspD3data = 1 Then
                stY = VB6.Format(DEFINI.Ydata(I), "0.000000E+00")
                stY = VB6.Format(stY, "@@@@@@@@@@@@@@@@@")
                If AspPlotFlag = 0 Then '測定値のみ
                    stt = stt & stY
                Else
                    stt = stt & stY
                End If
            ElseIf AspD3data = 2 Then

                stY = VB6.Format(DEFINI.Xdatb(I), "0.000000E+00")
                stY = VB6.Format(stY, "@@@@@@@@@@@@@@@@@")
                Dim stZ As String
                stZ = VB6.Format(DEFINI.Ydata(I), "0.000000E+00")
                stZ = VB6.Format(stZ, "@@@@@@@@@@@@@@@@@")
                stY = stY & stZ
                If AspPlotFlag = 0 Then '測定値のみ
                    stt = stt & stY
                Else
                    stt = stt & stY
                End If
            End If


            '   真値　≧　初期計算値0
            If AspPlotFlag >= 1 Then
                stY = VB6.Format(DEFINI.YdataIni(I), "0.000000E+00")
                stY = VB6.Format(stY, "@@@@@@@@@@@@@@@@@")
                ' YdataIni is appended for one-x data at any flag of 1 or more, but for two-x data
                ' only when AspPlotFlag is exactly 1.
                If AspD3data = 1 Then
                    stt = stt & stY
                ElseIf AspD3data = 2 And AspPlotFlag = 1 Then
                    stt = stt & stY
                Else
                End If
            End If

            '   近似差　
            If AspPlotFlag = 1 Then
                ' Residuals are computed only for steps inside NDPstat to NDPend. Outside that
                ' range, a dash placeholder is padded to the same 17-character width so later
                ' columns stay aligned.
                If (I < NDPstat) Or (NDPend < I) Then
                    stY = "         --      "
                Else
                    H1 = DEFINI.YdataIni(I) - DEFINI.Ydata(I)
                    stY = VB6.Format(H1, "0.000000E+00")
                End If
                stY = VB6.Format(stY, "@@@@@@@@@@@@@@@@@")
                stt = stt & stY
            End If

            '   真値　≧　近似計算値
            If AspPlotFlag >= 2 Then
                ' At flag 2, YdataSol is printed for every step, while its residual follows the
                ' same NDPstat to NDPend rule.
                stY = VB6.Format(DEFINI.YdataSol(I), "0.000000E+00")
                stY = VB6.Format(stY, "@@@@@@@@@@@@@@@@@")
                stt = stt & stY
                If (I < NDPstat) Or (NDPend < I) Then
                    stY = "         --      "
                Else
                    H1 = DEFINI.YdataSol(I) - DEFINI.Ydata(I)
                    stY = VB6.Format(H1, "0.000000E+00")
                End If
                stY = VB6.Format(stY, "@@@@@@@@@@@@@@@@@")
                stt = stt & stY
            End If

        Next I

        '曲線表示
        fsize = g1.MeasureString("A", p1)
        ' The origin is offset by half the height of one letter. Because the table is a single
        ' multi-line string, the padded columns line up only as far as the font gives each
        ' character the same width.
        X0 = fsize.Width  '文字の横幅
        H0 = fsize.Height '文字の高さ
        X = H0 * 1 / 2 '文字の左上座標も文字の高さの半分ずらして指定。
        Y = H0 * 1 / 2 '文字の左上座標も文字の高さの半分ずらして指定。
        g1.DrawString(stt, p1, myBrush, X, Y)
        p1.Dispose()
        myBrush.Dispose()

    End Sub
    '----------------------------------  真値と近似折れ線表示
    '   Print numeric data
    '----------------------------------

    Private Sub PrintNumeric2()
        ' Spline-mode table. Each row shows the step, x (and the second x for two-x data), the
        ' displacement Ydata minus YFdata, the design value YFdata, Ydata, and the spline value at
        ' that row's x.
        Dim UA As Double
        Dim stX, stY, stZ As String
        Dim UB As Double
        Dim N2, I1, J1 As Short
        Dim WSP, I2 As Short
        Dim FileNo2 As Object = 0
        Dim K As Short
        Dim I As Integer
        Dim LINE1 As String = ""
        Dim dd() As Double = {}
        Dim DY1 As Double

        Dim g1 As System.Drawing.Graphics 'オブジェクトグラフィック変数宣言
        Dim p1 As Font = New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim myBrush As New SolidBrush(Color.Black)
        Dim fsize As New SizeF         '文字列の大きさ

        g1 = AutoGraphics(DrawH) '描画先をに設定()
        g1.Clear(Color.White)   'すべてをクリア


        fsize = g1.MeasureString("ABCDEFGHIJKLMNOP", p1)
        Dim X0 As Double = fsize.Width  '文字の横幅
        Dim H0 As Double = fsize.Height '文字の高さ
        Dim SP2 As Double = H0
        Dim WW As Double
        WW = SP2 * NOBS * 1.5

        If WW >= DrawH.Height Then DrawH.Height = WW
        Dim X As Single
        Dim Y As Single
        Dim W As Single = X0 * 12                                  '2015.01
        If W >= DrawH.Width Then DrawH.Width = W

        '   初版を埋める

        '   初期データ名称設計
        Dim AspVar As String
        Dim AspVar2 As String

        '   スプライン近似対話表示制御オプション
        If (AspgControlOption = 2) Or (AspgControlOption = 4) Then

        Else
            ' As in PrintNumeric, the title is skipped when AspgControlOption is 2 or 4, leaving a
            ' leading blank line.
            stX = DEFINI.Asp_Title
            LINE1 = LINE1 & stX
        End If

        If AspD3data = 1 Then
            ' For one-x data the step range is refreshed from AspFit2 before the range line is
            ' written; Val gives 0 for text that does not start with a number.
            AspStepSV = Val(AspFit2.Controls("StepS").Text)
            AspStepEV = Val(AspFit2.Controls("StepE").Text)
        End If

        '   評価範囲
        stX = "評価区間 ステップ" & Str(AspStepSV) & "-" & Str(AspStepEV) & _
        "（全区間 " & Str(1) & "-" & Str(NOBS) & "）"

        stY = stX

        LINE1 = LINE1 & vbCrLf & stX

        '   3次元データ
        Dim AspCOORD As Double
        Dim AspMX As Double
        Dim AspVX As Double
        Dim AspMY As Double
        Dim AspVY As Double
        Dim SS As Double
        Dim AspSTD As Double

        If AspD3data = 1 Then
            AspVar = "x"
            If AspFuncVar <> "" Then
                AspVar = AspFit2.Controls("FxVar").Text 'x変数タイトルの変更
            End If
            stX = "ステップ" & "    観測座標 " & LSet(AspVar, 4)
            stX = stX & "         観測変位"
            stX = stX & "      設計関数値F" & "    変位値+設計値" & " スプライン計算値"
            ' The step range is read from AspFit2's StepS and StepE boxes, the same values
            ' used for the evaluation-range line above.
            AspStepSV = Val(AspFit2.Controls("StepS").Text)
            AspStepEV = Val(AspFit2.Controls("StepE").Text)
            ' The fitted point count goes to RevPoland.NOBSt, so steps 5 to 14 give 10.
            RevPoland.NOBSt = AspStepEV - AspStepSV + 1

            Dim XD(), YD() As Double

            I1 = AspStepSV
            J1 = AspStepEV
            N2 = J1 - I1 + 1

            ' WSP works out to 5·N2 − 2 and sizes the buffer handed to BuildAkimaSpline; for N2 of
            ' 10 it is 48, so dd gets indices 0 to 48.
            WSP = 3 + N2 + (N2 - 1) * 4 - 1
            ReDim XD(N2 - 1)
            ReDim YD(N2 - 1)
            ReDim dd(WSP)

            For I2 = 1 To N2
                ' Only steps StepS to StepE are copied, into zero-based arrays, so XD(0) holds
                ' Xdata(StepS).
                XD(I2 - 1) = DEFINI.Xdata(I1 + I2 - 1)
                YD(I2 - 1) = DEFINI.Ydata(I1 + I2 - 1)
            Next I2

            '   近似データテーブル（スプライン用）
            Call CuSpline.BuildAkimaSpline(XD, YD, N2, dd)
        ElseIf AspD3data = 2 Then

            '   X1 variable
            AspVar = "x1" 'x変数タイトルの初期設定
            If AspFuncVar <> "" Then
                AspVar = AspFit2.Controls("FxVar").Text 'x変数タイトルの変更
            End If
            AspVar2 = "x2" 'x変数タイトルの初期設定
            If AspFuncVar2 <> "" Then
                AspVar2 = AspFit2.Controls("FxVar2").Text 'x変数タイトルの変更
            End If


            stX = "ステップ" & "    観測座標 " & LSet(AspVar, 4)
            stX = stX & "    観測座標 " & LSet(AspVar2, 4)
            stX = stX & "         観測変位"
            stX = stX & "      設計関数値F" & "    変位値+設計値" & "     ｽﾌﾟﾗｲﾝ計算値"
            ' For two-x data the spline table is read from file number 9 rather than built. The
            ' first value is the table length and is also kept in dd(0); the remaining length
            ' minus 1 values fill dd(1) onward, so a first value of 50 gives indices 0 to 49.
            FileOpen(9, "SplineBuilded", OpenMode.Input)
            Input(9, FileNo2)

            ReDim dd(FileNo2 - 1)
            dd(0) = FileNo2
            For K = 1 To FileNo2 - 1
                Input(9, dd(K))
            Next K
            FileClose(9)
        End If


        '   近似データテーブル（スプライン用）
        LINE1 = LINE1 & vbCrLf & stX

        'Print numeric data for 平準化ｙの補正
        For I = 1 To DEFINI.NOBS
            '   xデータを表示
            stX = I
            ' Rows still cover every step from 1 to NOBS, not only the fitted range, so the spline
            ' is also evaluated at x values outside StepS to StepE.
            stX = VB6.Format(stX, "@@@@@@@@")
            LINE1 = LINE1 & vbCrLf & stX

            stX = VB6.Format(DEFINI.Xdata(I), "0.000000E+00")
            stX = VB6.Format(stX, "@@@@@@@@@@@@@@@@@")
            LINE1 = LINE1 & stX

            If AspD3data = 1 Then
                ' The displacement is Ydata minus YFdata. The next two columns print YFdata and
                ' Ydata, so the Ydata column equals the displacement plus the design value.
                DY1 = DEFINI.Ydata(I) - DEFINI.YFdata(I)
                stY = VB6.Format(DY1, "0.000000E+00")
                stY = VB6.Format(stY, "@@@@@@@@@@@@@@@@@")
                LINE1 = LINE1 & stY

            ElseIf AspD3data = 2 Then
                stY = VB6.Format(DEFINI.Xdatb(I), "0.000000E+00")
                stY = VB6.Format(stY, "@@@@@@@@@@@@@@@@@")
                DY1 = DEFINI.Ydata(I) - DEFINI.YFdata(I)
                stZ = VB6.Format(DY1, "0.000000E+00")
                stZ = VB6.Format(stZ, "@@@@@@@@@@@@@@@@@")
                stY = stY & stZ
                LINE1 = LINE1 & stY
            End If


            stY = VB6.Format(DEFINI.YFdata(I), "0.000000E+00")
            stY = VB6.Format(stY, "@@@@@@@@@@@@@@@@@")
            LINE1 = LINE1 & stY

            stY = VB6.Format(DEFINI.Ydata(I), "0.000000E+00")
            stY = VB6.Format(stY, "@@@@@@@@@@@@@@@@@")
            LINE1 = LINE1 & stY

            '   スプライン計算値

            If AspD3data = 1 Then
                ' Only SS from this call is printed; for two-x data, only AspMX of the four
                ' outputs is printed.
                Call CuSpline.SplineDifferentiation(dd, DEFINI.Xdata(I), SS, AspCOORD, AspSTD)
                stY = VB6.Format(SS, "0.000000E+00")
            ElseIf AspD3data = 2 Then
                Call BiSpline.SplineDifferentiation2D(dd, DEFINI.Xdata(I), DEFINI.Xdatb(I), AspMX, AspVX, AspMY, AspVY)
                stY = VB6.Format(AspMX, "0.000000E+00")
            End If
            stY = VB6.Format(stY, "@@@@@@@@@@@@@@@@@")
            LINE1 = LINE1 & stY
        Next I


        '曲線表示

        X = H0 * 1 / 2 '文字の左上座標も文字の高さの半分ずらして指定。
        ' Here H0 is still the line height measured with the 16-character sample, so the origin is
        ' offset by half of that height.
        Y = H0 * 1 / 2 '文字の左上座標も文字の高さの半分ずらして指定。
        g1.DrawString(LINE1, p1, myBrush, X, Y)
        p1.Dispose()
        myBrush.Dispose()


    End Sub

End Class
