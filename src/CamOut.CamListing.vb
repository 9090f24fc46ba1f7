' Builds a table of zoom-step spacings, copies it to the clipboard, and handles the buttons that
' leave this view. PrinCamL prepares the DrawP panel, then calls PrinCamClip. For each step,
' PrinCamClip either solves two spacings from a quadratic or applies the stored steps plus
' InnerZoom, then formats one row. The shared Th array is changed for each step and restored
' before the next one. Astep, Bstep, Cstep and Fstep are filled in as side results. Both click
' handlers clear and hide DrawP before opening or closing forms.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Partial Public Class CamOut
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "

#End Region
    ''' <summary>
    ''' The whole table is built as one string and only reaches the clipboard after the loop. Any
    ''' runtime error jumps to ErrHandle, so nothing is copied.
    ''' </summary>
    Private Sub PrinCamClip()
        On Error GoTo ErrHandle

        Dim i, StartR, c, n, G, U, V, W, m As Integer
        Dim b, d, Tbb As Double
        Dim TTLH, ThhinB, DelThH, ThhinH, BBB, TheH As Double
        Dim AAA, BBC, TheA, TheB, EB, EC, CC, KRT1, KRT2, DelThv, DelThS, StandTh, ThinStand, ThinMest As Double
        Dim TTLV, BBB1, BBB2, KSin, TrtV As Double
        Dim In0, BBK, BBD, NegP, NewV, NewW, SaveG, SaveV, SaveW, TtlA, Th0Sv, BfH, DelThP, ZeroH As Double
        Dim Strr, Tmp As String
        Dim AAD, AAE, AAF As Double


        Cursor.Current = Cursors.WaitCursor

        Dim OutStr As String = ""


        ' With four groups, G, V and W index the three spacings that are varied. The rear range
        ' n..m starts just after W and ends at the last surface.
        If Gunsu = 4 Then
            StartR = 1
            G = Th1V
            U = G + 1
            V = Th2V
            c = V + 1
            W = Th3V
            n = W + 1
            m = Msurf - 1
        End If
        ' With two groups, n, m and W all equal Msurf-1. The n <> m test below is therefore false,
        ' and TrtV reduces to -TTLV.
        If Gunsu = 2 Then
            StartR = 1
            G = 1
            U = 1
            V = Th2V
            c = V + 1
            W = Msurf - 1
            n = W
            m = W
        End If

        If InnerFlag = 0 Then
            If Gunsu = 2 Then Gunsu = 2.4
            If Gunsu = 2.4 Then Gunsu = 2
        End If

        ColHaba = 20
        Const LinMax As Integer = 30
        Dim Lincnt As Integer = 0


        ' Lincnt counts rows since the last header. sur3 marks every fifth step index for
        ' grouping.
        For i = SstepV To EstepV
            Lincnt = Lincnt + 1
            Dim sur3 As Integer = (i Mod 5)
Title:
            ' A header is printed at the first step, and a new one only where the count passes
            ' LinMax on an index ending in 1 or 6. For example, with SstepV = 0 and 31 rows
            ' printed, i = 30 has sur3 = 0, so the header waits until i = 31.
            If i = SstepV Or (Lincnt > LinMax And sur3 = 1) Then
                Lincnt = 1
                OutStr = OutStr & LensHeadder & vbCrLf
                Tmp = Head(1) & Head(2) & Head(3) & Head(4)
                If InnerFlag = 1 Then Tmp = Tmp & "IF_Th(i-1)IF_Th(j)IF移動量"
                Tmp = Tmp & Head(5) & Head(6) & Head(7) & Head(4)
                If Finite = 1 Then Tmp = Tmp & Head(8) & "( 逆倍率 )" & vbCrLf
                OutStr = OutStr & Tmp
            End If
            If InnerFlag = 0 Then
                In0 = DeltaThV * i
                ' For cam types other than 0, the step for the first spacing is read from Astep
                ' instead of being DeltaThV times i.
                If CamTypeV <> 0 Then In0 = CDbl(Astep(i))
                ' TrtV is derived from the Gauss values of the rear range n..m together with Bt(0)
                ' + Dstep(i). If BBB1 is zero, that formula cannot divide, so CalcTTLA supplies
                ' the term instead.
                If n <> m Then
                    Gauss(n, m, AAA, BBB, BBB1, BBB2)
                    If BBB1 <> 0 Then
                        BBK = -1 / BBB1
                        EB = (BBB2 - 1) / BBB1
                        EC = (1 - AAA) / BBB1
                        TTLV = Bt(0) + Dstep(i)
                        TrtV = 1 / BBK - 1 / (TTLV - EC)
                        TrtV = 1 / TrtV - EB
                    Else
                        TTLV = Bt(0) + Dstep(i)
                        CalcTTLA(TtlA, n, m)
                        TrtV = -(TTLV + TtlA)
                    End If
                Else
                    TTLV = Bt(0) + Dstep(i)
                    TrtV = -TTLV
                End If
                ' The first spacing is shifted by In0 only for the Gauss call over StartR..V, then
                ' restored at 106. KRT1 therefore uses the unshifted Th.
                If Gunsu = 2 Then Th0Sv = Th(0) : Th(0) = Th0Sv + In0
                If Gunsu = 4 Then StandTh = Th(G) : Th(G) = StandTh + In0
                Gauss(StartR, V, AAA, BBB, BBB1, BBB2)
                BBC = -AAA / BBB1
                ' For a finite object distance with nonzero Th(0), BBC is recomputed from the
                ' Gauss values and Th(0) instead of -AAA/BBB1.
                If Finite = 1 And Th(0) <> 0 Then
                    AAD = -BBB1
                    AAE = (BBB2 - 1) / BBB1
                    AAF = (1 - AAA) / BBB1
                    BBC = AAF + 1 / (AAD - 1 / (Th(0) + AAE))
                End If

                If Gunsu = 2 Then Th(0) = Th0Sv
                If Gunsu = 4 Then Th(G) = StandTh

                If Gunsu = 2 And Finite = 1 Then
                    KRT1 = TTL(0) + Th(0) + Bt(0) - TTL(2) - BBC - Th(0) - In0
                ElseIf Gunsu = 4 Then
                    KRT1 = TTL(0) - TTL(1) - TTL(2) - Th(G) - In0 - BBC - TrtV - TTL(4)
                Else
                End If
                ' The Gauss values of range c..W and KRT1 become the coefficients of a monic
                ' quadratic in CC: BBB is the linear term and BBB1 the constant.
                Gauss(c, W, AAA, BBB, BBB1, BBB2)
                BBD = (BBB2 - 1) / BBB1
                DelThH = (1 - AAA) / BBB1
                NegP = -BBB1
                KRT2 = KRT1
                AAA = KRT2 - TTL(3)

                BBB = BBD - AAA + DelThH
                BBB1 = -(AAA + BBD - DelThH) / NegP
                BBB1 = BBD * (DelThH - AAA) - BBB1
                BBB2 = Math.Abs(BBB * BBB - 4 * BBB1)

                ' Each root CC gives a pair of values: the new V spacing (BBC + CC) and the new W
                ' spacing (AAA - CC, plus TrtV for four groups).
                CC = (-BBB + Math.Sqrt(BBB2)) / 2
                Tbb = AAA - CC
                ThhinB = BBC + CC
                ThinMest = Tbb + TrtV
                If Gunsu = 2 Then ThinMest = Tbb
                CC = (-BBB - Math.Sqrt(BBB2)) / 2
                Tbb = AAA - CC
                ThhinH = BBC + CC
                ThinStand = Tbb + TrtV
                If Gunsu = 2 Then ThinStand = Tbb

                NewV = ThhinB
                NewW = ThinMest
                ' The root whose W spacing lies closer to the current Th(W) is kept. For example,
                ' with Th(W) = 10, ThinMest = 9.5 and ThinStand = 14, TheA = 0.5 and TheB = 4, so
                ' the first root stays.
                TheA = Math.Abs(ThinMest - Th(W))
                TheB = Math.Abs(ThinStand - Th(W))
                If TheA > TheB Then
                    NewV = ThhinH
                    NewW = ThinStand
                End If

                ' The original spacings are saved before the trial values go into Th. This lets
                ' the code below the branch restore them.
                If Gunsu = 2 Then SaveG = Th(0)
                If Gunsu = 4 Then SaveG = Th(G)
                SaveV = Th(V)
                SaveW = Th(W)
                If Gunsu = 2 Then Th(0) = SaveG + In0
                If Gunsu = 4 Then Th(G) = SaveG + In0
                Th(V) = NewV
                Th(W) = NewW
                ' This Gauss call runs over the full system with the new spacings in place. Its
                ' AAA, BBB, BBB1 and BBB2 feed the TTLH/BfH block after the branch.
                Gauss(1, Msurf - 1, AAA, BBB, BBB1, BBB2)
                If CamTypeV = 0 Then Astep(i) = In0
                ' Bstep and Cstep hold offsets from the saved spacings, not absolute values. The
                ' InnerFlag = 1 branch adds them back.
                Bstep(i) = NewV - SaveV
                Cstep(i) = NewW - SaveW
            Else
                ' This branch adds the stored offsets to G, V and W. InnerZoom then returns b and
                ' d for the spacings at InStartV-1 and InEndV. The originals are saved first, so
                ' all five can be restored.
                SaveG = Th(G)
                SaveV = Th(V)
                SaveW = Th(W)
                DelThS = Th(InStartV - 1)
                DelThv = Th(CInt(InEndV))

                Th(G) = Th(G) + Astep(i)
                Th(V) = Th(V) + Bstep(i)
                Th(W) = Th(W) + Cstep(i)
                TTLV = Bt(0) + Dstep(i)
                InnerZoom(TTLV, b, d)
                ' Fstep(i) records the change of the InEndV spacing, with its sign reversed: d =
                ' 5.2 against an original 5.0 gives -0.2.
                Fstep(i) = -(d - DelThv)
                Th(InStartV - 1) = b
                Th(CInt(InEndV)) = d

                Gauss(1, Msurf - 1, AAA, BBB, BBB1, BBB2)
            End If
            '挿入方式=========================
            TTLH = -1 / BBB1
            ' These values come from whichever full-system Gauss call ran last in the branch
            ' above.
            BfH = -AAA / BBB1
            TheH = (BBB2 - 1) / BBB1
            DelThP = (1 - AAA) / BBB1

            Tmag = 0
            ' Only for a finite object distance are BfH replaced and Tmag computed. KSin is its
            ' reciprocal. Otherwise Tmag stays 0, and KSin and Strr keep their earlier values.
            If Finite = 1 And Th(0) <> 0 Then
                BfH = DelThP + 1 / (-BBB1 - 1 / (Th(0) + TheH))
                Tmag = -(BfH - DelThP) / (Th(0) + TheH)
                KSin = 1 / Tmag
            End If

            ' Restoring every modified spacing here keeps Th unchanged from one step to the next.
            ' Without this, each step would start from the previous step's values.
            If Gunsu = 2 And InnerFlag = 0 Then Th(0) = SaveG
            If Gunsu = 4 Or InnerFlag = 1 Then Th(G) = SaveG
            Th(V) = SaveV
            Th(W) = SaveW
            If InnerFlag = 1 Then Th(InStartV - 1) = DelThS
            If InnerFlag = 1 Then Th(CInt(InEndV)) = DelThv

            ' The Format patterns fix each column's numeric layout. Rows rely on string
            ' concatenation, not separators.
            Ustr(1) = VB6.Format(i, "####0")
            Ustr(2) = VB6.Format(Astep(i), "###0.000")
            Ustr(3) = VB6.Format(Bstep(i), "###0.000")
            Ustr(4) = VB6.Format(Cstep(i), "###0.000")
            If InnerFlag = 1 Then
                Vstr(1) = VB6.Format(b, "###0.000")
                Vstr(2) = VB6.Format(d, "###0.000")
                Vstr(3) = VB6.Format(Fstep(i), "###0.000")
            End If
            ZeroH = 0
            Ustr(5) = VB6.Format(ZeroH, "###0.000")
            Ustr(6) = VB6.Format(TTLH, "###0.000")
            Ustr(7) = VB6.Format(BfH, "###0.000")
            Ustr(8) = VB6.Format(Dstep(i), "###0.000")
            If Finite = 1 Then
                Ustr(9) = VB6.Format(Tmag, "####0.0000")
                Strr = VB6.Format(KSin, "####0.0000")
            End If

            ' A blank line comes before the first row after a header and before each index ending
            ' in 1 or 6, splitting the table into blocks of five.
            If Lincnt = 1 Or sur3 = 1.0 Then OutStr = OutStr & vbCrLf
            Tmp = Ustr(1) & Ustr(2) & Ustr(3) & Ustr(4)
            If InnerFlag = 1 Then Tmp = Tmp & Vstr(1) & Vstr(2) & Vstr(3)
            PrinOne(Ustr(6), 0, 1)
            PrinOne(Ustr(7), 0, 1)
            PrinOne(Ustr(8), 0, Finite)
            Tmp = Tmp & Ustr(6) & Ustr(7) & Ustr(8)
            If Finite = 1 Then Tmp = Tmp & Ustr(9) & Strr
            OutStr = OutStr & Tmp & vbCrLf
        Next i
        ' Clearing the clipboard first means it holds only the text of this table.
        My.Computer.Clipboard.Clear()
        My.Computer.Clipboard.SetText(OutStr)

        Cursor.Current = Cursors.Default

        Dim Str3 As String
        If Language = "ENG" Then
            Str3 = "Copied to clipboard." & vbCrLf
        Else
            Str3 = "クリップボードに表示内容をコピーしました。" & vbCrLf
        End If
        MsgBox(Str3, , AppName)
        Exit Sub
' The handler restores the cursor and closes file number 9. Error 76 gets a path message; any
' other error gets a generic one.
ErrHandle:
        Cursor.Current = Cursors.Default        '砂時計からマウスポインタに戻す
        FileClose(9)
        Dim Str2 As String
        If Language = "ENG" Then
            If Err.Number = 76 Then
                MsgBox("File Path not found.--PrinVamClip" & vbCrLf & Str2, , AppName)
            Else
                MsgBox("Unexpected Error ocurred.--PrinCamClip", , AppName)
            End If
        Else
            If Err.Number = 76 Then
                MsgBox("パスが見つかりません。--PrinCamClip" & vbCrLf & Str2, , AppName)
            Else
                MsgBox("予期しないエラーが発生しました--PrinCamClip", , AppName)
            End If
        End If
    End Sub

    Private Sub PrinCamL()
        ' The graphics object is taken before the panel is resized below. The header is later
        ' drawn through it at half a line height from the top-left corner.
        Dim G As Graphics = AutoRedraw(DrawP)  '2006.2.13
        Dim P2 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)                        'フォント設定
        Dim B As New System.Drawing.SolidBrush(Drawing.Color.Black)
        Dim size As New SizeF               'フォント情報取得用に追加

        Cursor.Current = Cursors.WaitCursor

        ' The panel is reset to the origin with a fixed 2000 by 3000 size before its height is
        ' possibly enlarged.
        DrawP.Top = 0                                                               '2006.2.14
        DrawP.Left = 0                                                              '2006.2.14
        DrawP.Width = 2000
        DrawP.Height = 3000

        G.Clear(Color.White)                                                        ' 背景を白で消去

        Dim H As Single, WW As Double
        Dim tw As Double

        If Language = "ENG" Then
            Me.Text = "Zoom Positions"
        Else
            Me.Text = "ズーム位置"
        End If


        Dim s As String = vbCrLf & LensHeadder & vbCrLf
        size = G.MeasureString(s, P2)                                                 'フォント情報取得
        WW = size.Width
        Dim hh As Single = size.Height
        Dim X As Single = CSng(hh * 0.5)                                                '文字列のＸ座標
        Dim Y As Single = CSng(hh * 0.5)                                                '文字列のＹ座標
        H = CSng(Y + hh * 5.0)
        ' The height grows with the surface count. For example, hh = 16 gives H = 8 + 80 = 88, and
        ' Msurf = 20 gives lyn = 3520, which exceeds 3000, so the panel becomes 3520 high.
        Dim lyn As Single = CSng(H * Msurf * 2.0)
        If lyn >= DrawP.Height Then DrawP.Height = lyn                      '2006.2.14

        ' The table goes to the clipboard. Only the header string is drawn on the panel.
        PrinCamClip()                               '全レンズ群レンズデータ出力 2006.2.13

        G.DrawString(s, P2, Brushes.Black, X, Y)                                        '文字列描写
        P2.Dispose()
        B.Dispose()
        G.Dispose()
        Cursor.Current = Cursors.Default        '砂時計からマウスポインタに戻す
    End Sub
    ''' <summary>
    ''' The panel image is blanked and hidden only if it is showing. After that, the CamShusei form
    ''' is opened.
    ''' </summary>
    Private Sub BariHosei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BariHosei.Click
        Dim G As Graphics = Graphics.FromImage(DrawP.Image)
        If DrawP.Visible = True Then
            G.Clear(Color.White) ' 背景を白で消去
            DrawP.Visible = False         '2006.2.15
        Else
        End If
        G.Dispose()
        CamShusei.Show()
    End Sub
    '
    Private Sub Cam_End_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cam_End.Click
        Dim G As Graphics = Graphics.FromImage(DrawP.Image)
        If DrawP.Visible = True Then
            G.Clear(Color.White) ' 背景を白で消去
            DrawP.Visible = False         '2006.2.15
        Else
        End If
        G.Dispose()
        ' For cam type 0, the BariType control on LoadCPO4A is recoloured and set to its first
        ' item's text before both forms close.
        If CamTypeV = 0 Then
            LoadCPO4A.BariType.ForeColor = System.Drawing.Color.Magenta
            LoadCPO4A.BariType.Text = CStr(LoadCPO4A.BariType.Items.Item(0))
        End If
        Me.Close()
        LoadCPO4A.Close()
    End Sub
End Class
