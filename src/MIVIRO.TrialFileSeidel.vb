' Writes a fresh trial licence record, computes per-surface and summed third-order Seidel terms
' for one wavelength column, and prepares the spot diagram dialog, all on state shared by the
' MIVIRO form. Seidel3 first traces a paraxial ray with 2x2 matrices into Seidel3V columns 1 and
' 2. It then derives columns 3 to 7 from those and writes their totals into row Msurf. Th(0) and F
' are overwritten during the trace and restored before Rout is shown.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class MIVIRO
    Inherits System.Windows.Forms.Form

    Public Sub CreateTrialLi()
        Dim Dirfile As String = "iyuser.bin"

        FileOpen(88, Dirfile, OpenMode.Binary, OpenAccess.Write) ' 処理ファイル

        ' DateValue drops the time of day, so IssueDateV is a whole-day OA number and TermDates1
        ' below counts days since BaseDateV.
        UserInfo1 = "" : IssueDate = Now : IssueDateV = DateValue(CObj(Now)).ToOADate
        UserInfo2 = "" : UserRandom = "" : ExecRandom = "" : TermDates2 = 30 : UserInfo3 = ""

        Dim Dum3 As Object

        Dum3 = "0000000000" ' Both Limited and Commercial version
        ProgTypeRan = Dum3

        ' Fields are written back to back with no keys, so any reader of iyuser.bin must read them
        ' in this same order and with the same types.
        FilePutObject(88, UserInfo1)   ' ユーザ情報レコード
        TermDates1 = IssueDateV - BaseDateV
        FilePutObject(88, TermDates1)   ' 学内ID
        FilePutObject(88, UserInfo2)   ' ユーザ情報レコード
        FilePutObject(88, UserRandom)   ' 学内ID
        FilePutObject(88, TermDates2)   ' ライセンス
        FilePutObject(88, UserInfo3)   ' ユーザ情報レコード
        FilePutObject(88, ProgTypeRan)  ' ユーザ情報レコード

    FileClose(88)

    End Sub

Private Sub Seidel3(ByRef IW As Short, ByRef ISS As Short, ByRef F As Double)

'===========================================================================
' ザイデルの基本３収差の計算
'===========================================================================

    Dim SEIDEL(2, 2), M(2, 2), R(2, 2) As Double
    Dim T As Double
    Dim SA1, OP, W As Double
    Dim Pw3, PW4, PW32 As Double
    Dim K As Short
    Dim H, PW As Double
    Dim IND, SumPw4, SumPw32, SumSenchi As Double
    Dim OF1, F0 As Double
    Dim SA10, W0, AI1, SENCHI, IND0 As Double

    SEIDEL(1, 1) = 1 : SEIDEL(2, 1) = 0 : SEIDEL(1, 2) = 0 : SEIDEL(2, 2) = 1
    M(1, 1) = 1 : M(2, 1) = 0 : M(1, 2) = 0 : M(2, 2) = 1
    ' Because F is ByRef and restored from F0, a caller passing 0 gets SysEFL back. Otherwise F
    ' becomes a scale factor: F = 50 with SysEFL = 100 gives 2, so column 3 is multiplied by 8,
    ' column 4 by 4, and columns 5 and 6 by 2.
    F0 = F
    If F = 0 Then
        F0 = SysEFL
        F = 1
    Else
        F = SysEFL / F
    End If
    R(1, 1) = 1 : R(1, 2) = 0 : R(2, 1) = 0 : R(2, 2) = 1
    SA10 = 1.0# / Th(0)    '近軸光線計算
    IND0 = Th(0) : Th(0) = 1 : W0 = 1 - SA10 : Seidel3V(0, 1) = W0 : Seidel3V(0, 2) = SA10
    SA10 = SA10 * Rn(0, IW) '<---環境屈折力変数(SA)
    ' R starts as identity and is passed to PMAT with each translation matrix M and refraction
    ' matrix SEIDEL. It is then applied to the starting pair (SA10, W0) to give the values for
    ' surface K+1.
    For K = 0 To Msurf - 1
        M(2, 1) = Th(K) / Rn(K, IW) ' 光線伝搬
        Call PMAT(M, R)
        SEIDEL(1, 2) = -(Rn(K + 1, IW) - Rn(K, IW)) * cv(K + 1) ' 屈折
        Call PMAT(SEIDEL, R)
        W = (R(1, 1) * SA10 + R(1, 2) * W0) / Rn(K + 1, IW) '-> W(K+1)
        SA1 = R(2, 1) * SA10 + R(2, 2) * W0                 '-> SA(K+1)
        Seidel3V(K + 1, 1) = SA1
        Seidel3V(K + 1, 2) = W
    Next K
    AI1 = 0 : IND = 0 : SumPw4 = 0
    SumPw32 = 0 : SumSenchi = 0 : OF1 = 0
    For K = 1 To Msurf - 1
        OP = Seidel3V(K, 1) * cv(K) + Seidel3V(K - 1, 2)
        H = Seidel3V(K, 1) * Rn(K - 1, IW) * OP
        PW = AI1
        ' A near-zero H would make 1/H blow up, so this surface's term is skipped and PW keeps
        ' only the running sum AI1.
        If Math.Abs(H) < 0.0000005 Then GoTo L10
        PW = PW + 1.0# / H
L10:    Pw3 = -(Rn(K - 1, IW) ^ 2) * Seidel3V(K, 1) * (OP ^ 2) * (Seidel3V(K, 2) / _
        Rn(K, IW) - Seidel3V(K - 1, 2) / Rn(K - 1, IW))
        PW4 = Pw3 * (PW - EntPupil)
        PW32 = PW4 * (PW - EntPupil)
        T = (Rn(K, IW) - Rn(K - 1, IW)) * cv(K) / (Rn(K - 1, IW) * Rn(K, IW))
        SENCHI = (PW32 + T) * (PW - EntPupil)
        Pw3 = Pw3 * (F ^ 3)
        PW4 = PW4 * (F ^ 2)
        PW32 = PW32 * F
        T = T * F
        Seidel3V(K, 3) = Pw3
        Seidel3V(K, 4) = PW4
        Seidel3V(K, 5) = PW32
        Seidel3V(K, 6) = T
        Seidel3V(K, 7) = SENCHI
        ' When K equals ISS the loop ends here, so later surfaces and the totals row Msurf are not
        ' written in this call.
        If K = ISS Then GoTo L20
        IND = IND + Pw3
        SumPw4 = SumPw4 + PW4
        SumPw32 = SumPw32 + PW32
        SumSenchi = SumSenchi + SENCHI
        OF1 = OF1 + T
        ' AI1 feeds PW of the next surface; the last surface has no successor, so it adds nothing.
        If K < Msurf - 1 Then
            H = Rn(K, IW) * Seidel3V(K, 1) * Seidel3V(K + 1, 1)
            If Math.Abs(H) < 0.0000005 Then GoTo L15
            AI1 = AI1 + Th(K) / H
L15:
        End If
    Next K
    Seidel3V(Msurf, 3) = IND
    Seidel3V(Msurf, 4) = SumPw4
    Seidel3V(Msurf, 5) = SumPw32
    Seidel3V(Msurf, 6) = OF1
    Seidel3V(Msurf, 7) = SumSenchi
L20:
    Th(0) = IND0 : F = F0
    RayInterFace = -2 : EvalInterFace = -2
    Rout.MnuGraph.Visible = False : Rout.Copy.Visible = True
    Rout.Show()
End Sub

Private Sub RayFobOpen()

    Nstop = ASTOP
    RayTraceDialog.Controls.Item("Label3").Visible = False
    RayTraceDialog.Controls.Item("Label6").Visible = False
    If Language = "ENG" Then
        RayTraceDialog.Text = "Spot Diagram"
    Else
        RayTraceDialog.Text = "スポットダイヤグラム"
    End If
    ' Each coordinate is rounded to five decimals, then right-aligned in a 16-character field by
    ' the @ pattern.
    RayTraceDialog.Controls.Item("RayObjY").Text = VB6.Format(VB6.Format(RayObjYV, "0.00000"), "@@@@@@@@@@@@@@@@") ' 物体位置初期値
    RayTraceDialog.Controls.Item("RayObjX").Text = VB6.Format(VB6.Format(RayObjXV, "0.00000"), "@@@@@@@@@@@@@@@@")
    RayTraceDialog.Controls.Item("RayObjZ").Text = VB6.Format(VB6.Format(RayObjZV, "0.00000"), "@@@@@@@@@@@@@@@@")
    RayTraceDialog.Controls.Item("RefSurfNbr").Visible = False
    RayTraceDialog.Controls.Item("RayRefY").Text = VB6.Format(VB6.Format(RayRefYV, "0.00000"), "@@@@@@@@@@@@@@@@")
    RayTraceDialog.Controls.Item("RayRefX").Text = VB6.Format(VB6.Format(RayRefXV, "0.00000"), "@@@@@@@@@@@@@@@@")
    RayTraceDialog.Controls.Item("WaveNbr").Visible = False             ' 高度の単位
    If Th(0) > FinInf Then RayTraceDialog.Controls.Item("RayObjZ").Visible = False
    Lens.CurrentCell = Nothing
    ' ShowDialog is modal, so the form is disabled only after the dialog closes.
    RayTraceDialog.ShowDialog()
    Me.Enabled = False
End Sub
End Class
