' GetZtestType gets four values from Gauss for surfaces i and j, builds a quadratic from them and
' the offset OiD - tt, and returns 1 or 2 for the root whose resulting position lands closer to
' Th. SqrErr is set to 999 if the quadratic has no real roots. InnerData checks the
' InStartV..InEndV surface range against Msurf and Rn, then calls Gauss, and reports any failure
' in an English or Japanese message box.
Partial Module DEFINI
    Public Sub GetZtestType(ByRef i As Object, ByRef j As Object, ByRef OiD As Object, ByRef tt As Object, ByRef BackIminus1 As Object, ByRef ZtestType As Object, ByRef SqrErr As Object)
        SqrErr = 0
        Dim Pi As Double
        Dim Ui As Double
        Dim nuUi As Double
        Dim nuUim1 As Double
        Dim uuU As Double
        Dim aaA As Double
        Dim bbB As Double
        Dim DzD1 As Double
        Dim DzD2 As Double
        Dim DD As Double
        Dim dzTh1 As Double
        Dim dzTh2 As Double
        Call Gauss(i, j, nuUi, Ui, Pi, nuUim1)
        ' The Ui that Gauss returned is discarded; from here on Ui holds -Pi.
        Ui = -Pi
        uuU = (nuUim1 - 1) / Pi
        nuUi = (1 - nuUi) / Pi
        Dim Ah As Double
        nuUim1 = OiD - tt
        bbB = uuU - nuUim1 + nuUi
        Pi = -(nuUim1 + uuU - nuUi) / Ui
        Pi = uuU * (nuUi - nuUim1) - Pi
        ' DD is the discriminant of a² + bbB·a + Pi = 0. Its two roots are taken at the next
        ' steps.
        DD = bbB * bbB - 4 * Pi
        If DD < 0 Then
            ' ZtestType is left unchanged on this path, so callers must check SqrErr first.
            SqrErr = 999
            Exit Sub
        End If
        aaA = (-bbB + Math.Sqrt(DD)) / 2
        DzD1 = nuUim1 - aaA
        ' Any j above Msurf - 1 matches neither branch, so dzTh1 and dzTh2 both stay 0 and
        ' ZtestType becomes 1.
        If j = Msurf - 1 Then
            dzTh1 = System.Math.Abs(DzD1 - Th(Msurf - 1))
        End If
        If j < Msurf - 1 Then
            Ah = BackIminus1 + aaA
            dzTh1 = System.Math.Abs(Ah - Th(i - 1))
        End If
        aaA = (-bbB - Math.Sqrt(DD)) / 2
        DzD2 = nuUim1 - aaA
        If j = Msurf - 1 Then
            dzTh2 = System.Math.Abs(DzD2 - Th(Msurf - 1))
        End If
        If j < Msurf - 1 Then
            Ah = BackIminus1 + aaA
            dzTh2 = System.Math.Abs(Ah - Th(i - 1))
        End If
        ZtestType = 1
        ' Ties pick 1. For example, dzTh1 = 0.3 and dzTh2 = 0.1 gives 2.
        If dzTh1 > dzTh2 Then ZtestType = 2
    End Sub
    Public Sub InnerData(ByRef Ercheck As Object)
        Ercheck = 0
        Dim i1, i2 As Short
        i1 = InStartV
        i2 = InEndV

        ' Only the first failed check sets Ercheck, giving codes 1 to 5.
        If i1 <= 1 Then
            Ercheck = 1
        ElseIf i2 > Msurf - 1 Then
            Ercheck = 2
        ElseIf i2 <= i1 Then
            Ercheck = 3
        ElseIf Rn(i1 - 1, 1) <> 1 Then
            Ercheck = 4
        ElseIf Rn(i2, 1) <> 1 Then
            Ercheck = 5
        End If

        Dim u, v As Double
        Dim j, k As Double
        If Ercheck = 0 Then
            Call Gauss(i1, i2, u, v, j, k)
            ' j is Gauss's third output, the value GetZtestType stores in Pi.
            If j = 0 Then Ercheck = 6
        End If


        If Ercheck = 0 Then
        ElseIf Ercheck = 6 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Invalid surface numbers. Power of moved component is 0.", 0 + MsgBoxStyle.Exclamation, "Inner Focus")
            Else
                MsgBox("動作部のパワーが０のため調整不可", 0 + MsgBoxStyle.Exclamation, "インナーフォーカス")
            End If
        ElseIf Ercheck <> 6 Then
            If ComAnalysis.Language = "ENG" Then
                MsgBox("Invalid data ---Err#" & Str(Ercheck), 0 + MsgBoxStyle.Exclamation, " Inner Focus")
            Else
                MsgBox("入力データが不正です---Err#" & Str(Ercheck), 0 + MsgBoxStyle.Exclamation, "インナーフォーカス")
            End If
        End If
    End Sub
End Module
