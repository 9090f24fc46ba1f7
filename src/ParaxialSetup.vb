' Computes first-order system distances and the entrance and exit pupil positions for the surface
' data in DEFINI, stores them in ComAnalysis and shows them in this form's text boxes. SysMagSet
' traces surfaces 1 to Msurf-1 with DEFINI.GaussA and derives four distances from that trace and
' ComAnalysis.tempSysMag. It then runs ApertSet, FieldSet and AstopSet in that order. AstopSet
' checks the stop surface index and traces with DEFINI.Nodp to find both pupils. SysMagSet0
' repeats SysMagSet's arithmetic for a given magnification and returns the results through ByRef
' parameters instead of ComAnalysis and the form.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class ParaxialSetup
    Inherits System.Windows.Forms.Form

    Private Sub AstopSet()
        Dim VarA As Short
        Dim ErrMsg As String
        Dim j As Short, jj As Short, I As Short
        Dim temp1 As Double, temp2 As Double, temp3 As Double
        Dim Px0 As Double, Pm0 As Double, PMsum As Double
        Dim Qx0 As Double, HMsum As Double, QMsum As Double
        Dim Hm As Double, Qm As Double
        Dim Qm0 As Double, Hm0 As Double
        Dim MsumQ As Double
        Dim MsumC As Short

        ' VarA starts at zero, so a nonzero value after the call comes from Nodp; it chooses how
        ' the entrance pupil is taken.
        VarA = 0

        ' This range covers 0, negatives, and the last surface or beyond. ASTOP and tempASTOP
        ' are reset to 1 here.
        If (ComAnalysis.tempASTOP <= 0) Or (ComAnalysis.tempASTOP >= DEFINI.Msurf) Then
            ComAnalysis.tempEntPupil = 0.0#
            ComAnalysis.tempExtPupil = 0.0#
            ComAnalysis.ASTOP = 1
            ComAnalysis.tempASTOP = 1
        End If

        ' After the reset above, only stop surfaces 2 to Msurf-1 reach the ElseIf. A stop on
        ' surface 1 puts the entrance pupil at distance 0.
        If ComAnalysis.tempASTOP = 1 Then
            ComAnalysis.tempEntPupil = 0.0#
        ElseIf ComAnalysis.tempASTOP < DEFINI.Msurf Then
            j = 1 : I = ComAnalysis.tempASTOP : MsumC = -2
            If DEFINI.Rn(I - 1, 1) = 1 Then
                MsumQ = DEFINI.Th(I - 1)
                DEFINI.Nodp(j, I - 1, MsumC, MsumQ, HMsum, QMsum, Px0, Qx0, PMsum, Pm0, Qm, Hm, Qm0, Hm0, VarA) 'rev0811
            Else
                MsumQ = 0.000000000000001
                DEFINI.Nodp(j, I, MsumC, MsumQ, HMsum, QMsum, Px0, Qx0, PMsum, Pm0, Qm, Hm, Qm0, Hm0, VarA) 'rev0811
            End If
            ' With a nonzero VarA, the entrance pupil is the sum Th(1) to Th(I-1). For example,
            ' stop 3 with Th(1)=5 and Th(2)=2 gives 7. Otherwise it is the negated HMsum from the
            ' trace.
            If VarA <> 0 Then
                ComAnalysis.tempEntPupil = 0.0#
                For jj = 1 To I - 1 Step 1
                    ComAnalysis.tempEntPupil = ComAnalysis.tempEntPupil + DEFINI.Th(jj)
                Next jj
            Else
                ComAnalysis.tempEntPupil = -HMsum
            End If

            temp1 = ComAnalysis.tempSAY1 / DEFINI.Th(0)
            temp2 = (DEFINI.Th(0) + ComAnalysis.tempEntPupil) * temp1
            If temp2 < 0.0# Then temp2 = -temp2
            ' Th(0) plus the entrance pupil divides the next step. Within 1e-6 of zero, a message
            ' is shown and the sub returns before the exit pupil trace, leaving the pupil text
            ' boxes unchanged.
            If Math.Abs(DEFINI.Th(0) + ComAnalysis.tempEntPupil) < 0.000001 Then
                ' Any Language other than "ENG" gets the Japanese message.
                If ComAnalysis.Language = "ENG" Then
                    ErrMsg = "Invalid Aperture STOP position."
                    ErrMsg = ErrMsg & vbCrLf + "Object surface and Entrance Pupil have the same position."
                Else
                    ErrMsg = "絞り面の指定が不適切です"
                    ErrMsg = ErrMsg & vbCrLf + "入射瞳が物体面に重なります"
                End If
                MsgBox(ErrMsg, MsgBoxStyle.OkOnly, DEFINI.AppName)
                temp3 = 0.0#
                Return
            End If
            temp1 = ComAnalysis.tempSCY0 / (DEFINI.Th(0) + ComAnalysis.tempEntPupil)
            temp3 = ComAnalysis.tempEntPupil * temp1
        End If

        ' The exit pupil trace covers surfaces 1 to Msurf-1 and starts from the negated entrance
        ' pupil, so 25 becomes -25. An entrance pupil of exactly 0 is replaced by 1e-15.
        MsumC = 1
        MsumQ = 0.000000000000001
        If ComAnalysis.tempEntPupil <> 0.0# Then MsumQ = -ComAnalysis.tempEntPupil

        DEFINI.Nodp(1, DEFINI.Msurf - 1, MsumC, MsumQ, HMsum, QMsum, Px0, Qx0, PMsum, Pm0, Qm, Hm, Qm0, Hm0, VarA) 'rev0811
        ComAnalysis.tempExtPupil = HMsum
        ' Magnitudes of at least 1e5 or below 1e-5, zero included, use scientific form, e.g.
        ' 250000 gives "2.500000E+05". Other values get six decimals, e.g. 12.5 gives "12.500000".
        If (Math.Abs(ComAnalysis.tempEntPupil) >= 100000.0#) Or (Math.Abs(ComAnalysis.tempEntPupil) < 0.00001) Then
            P_EntPupil.Text = VB6.Format(ComAnalysis.tempEntPupil, "0.000000E+00")
        Else
            P_EntPupil.Text = VB6.Format(ComAnalysis.tempEntPupil, "#####0.000000")
        End If
        ' Sixteen @ placeholders right-align the formatted text in a 16-character field by padding
        ' spaces on the left.
        P_EntPupil.Text = VB6.Format(P_EntPupil.Text, "@@@@@@@@@@@@@@@@")
        If (Math.Abs(ComAnalysis.tempExtPupil) >= 100000.0#) Or (Math.Abs(ComAnalysis.tempExtPupil) < 0.00001) Then
            P_ExitPupil.Text = VB6.Format(ComAnalysis.tempExtPupil, "0.000000E+00")
        Else
            P_ExitPupil.Text = VB6.Format(ComAnalysis.tempExtPupil, "#####0.000000")
        End If
        P_ExitPupil.Text = VB6.Format(P_ExitPupil.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' Returns object and back distances for magnification tempV through ByRef parameters. When Qm
    ''' is 0, both outputs keep their incoming values, and varE is set only locally.
    ''' </summary>
    Private Sub SysMagSet0(ByRef tempV As Double, ByRef tempSysObj As Double, ByRef tempSysBack As Double)
        Dim temp1 As Double, temp2 As Double, temp3 As Double, temp4 As Double
        Dim temp5 As Double, temp6 As Double, temp7 As Double, temp8 As Double, temp9 As Double
        Dim tempV2 As Double, Qm As Double, Qm0 As Double
        Dim varE As Short

        varE = 0 'rev0811
        DEFINI.GaussA(1, DEFINI.Msurf - 1, 1, tempV2, temp1, Qm, Qm0) 'rev0811
        If Qm = 0.0# Then
            varE = 991
            P_SysMag.Focus()
        Else
            ' All three quantities divide by Qm, which is why Qm = 0 is rejected first. temp5 and
            ' temp4 are also divided by Rn of the last traced surface.
            temp6 = -DEFINI.Rn(DEFINI.Msurf - 1, 1) / Qm
            temp5 = ((Qm0 - 1.0#) / Qm) / DEFINI.Rn(DEFINI.Msurf - 1, 1)
            temp4 = ((1.0# - tempV2) / Qm) / DEFINI.Rn(DEFINI.Msurf - 1, 1)
            temp1 = temp5 'rev0829
            temp2 = temp4
            ' A magnification of 0 sets temp8 to 1e15 and temp9 to 0. The object distance becomes
            ' very large, and the back distance is just temp6 + temp4.
            If tempV = 0.0# Then
                temp8 = 1.0E+15
                temp9 = 0.0#
                temp7 = temp6 + temp8
                temp3 = temp6 + temp9

                tempSysObj = temp7 - temp5
                tempSysBack = temp3 + temp4
            Else
                ' temp8 times temp9 always equals temp6 squared. For example, temp6=100 and
                ' tempV=-0.5 give temp8=200 and temp9=50, so the object distance is 300-temp5 and
                ' the back distance is 150+temp4.
                temp8 = -temp6 / tempV
                temp9 = temp6 * temp6 / temp8
                temp7 = temp6 + temp8
                temp3 = temp6 + temp9

                tempSysObj = temp7 - temp5
                tempSysBack = temp3 + temp4
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the same arithmetic as SysMagSet0 but takes the magnification from
    ''' ComAnalysis.tempSysMag. It writes the four distances to ComAnalysis and to the text boxes.
    ''' </summary>
    Private Sub SysMagSet()
        Dim temp1 As Double, temp3 As Double, temp4 As Double
        Dim temp5 As Double, temp6 As Double, temp7 As Double, temp8 As Double, temp9 As Double
        Dim tempV2 As Double, Qm As Double, Qm0 As Double
        Dim varE As Short

        varE = 0

        DEFINI.GaussA(1, DEFINI.Msurf - 1, 1, tempV2, temp1, Qm, Qm0) 'rev0811

        ' Returning here skips the display and the three following setups, so the ComAnalysis
        ' values from earlier runs stay in place.
        If Qm = 0.0# Then
            varE = 991
            P_SysMag.Focus()
            Return
        Else
            temp6 = -DEFINI.Rn(DEFINI.Msurf - 1, 1) / Qm
            temp5 = ((Qm0 - 1.0#) / Qm) / DEFINI.Rn(DEFINI.Msurf - 1, 1)
            temp4 = ((1.0# - tempV2) / Qm) / DEFINI.Rn(DEFINI.Msurf - 1, 1)
            ComAnalysis.tempSysFnp = temp5 'rev0829
            ComAnalysis.tempSysSnp = temp4
        End If
        If ComAnalysis.tempSysMag = 0.0# Then
            temp8 = 1.0E+15
            temp9 = 0.0#
            temp3 = temp6 + temp8
            temp7 = temp6 + temp9
            ComAnalysis.tempSysObj = temp3 - temp5
            ComAnalysis.tempSysBack = temp7 + temp4
        Else
            temp8 = -temp6 / ComAnalysis.tempSysMag
            temp9 = temp6 * temp6 / temp8
            temp3 = temp6 + temp8
            temp7 = temp6 + temp9
            ComAnalysis.tempSysObj = temp3 - temp5

            ComAnalysis.tempSysBack = temp7 + temp4  ' 0810
        End If

        If (Math.Abs(ComAnalysis.tempSysObj) >= 100000.0#) Or (Math.Abs(ComAnalysis.tempSysObj) < 0.00001) Then
            P_Obj.Text = VB6.Format(ComAnalysis.tempSysObj, "0.000000E+00")
        Else
            P_Obj.Text = VB6.Format(ComAnalysis.tempSysObj, "#####0.000000")
        End If
        P_Obj.Text = VB6.Format(P_Obj.Text, "@@@@@@@@@@@@@@@@")
        If (Math.Abs(ComAnalysis.tempSysBack) >= 100000.0#) Or (Math.Abs(ComAnalysis.tempSysBack) < 0.00001) Then
            P_Back.Text = VB6.Format(ComAnalysis.tempSysBack, "0.000000E+00")
        Else
            P_Back.Text = VB6.Format(ComAnalysis.tempSysBack, "#####0.000000")
        End If
        P_Back.Text = VB6.Format(P_Back.Text, "@@@@@@@@@@@@@@@@")

        If (Math.Abs(ComAnalysis.tempSysFnp) >= 100000.0#) Or (Math.Abs(ComAnalysis.tempSysFnp) < 0.00001) Then
            P_Fnp.Text = VB6.Format(ComAnalysis.tempSysFnp, "0.000000E+00")
        Else
            P_Fnp.Text = VB6.Format(ComAnalysis.tempSysFnp, "#####0.000000")
        End If
        P_Fnp.Text = VB6.Format(P_Fnp.Text, "@@@@@@@@@@@@@@@@")

        If (Math.Abs(ComAnalysis.tempSysSnp) >= 100000.0#) Or (Math.Abs(ComAnalysis.tempSysSnp) < 0.00001) Then
            P_Snp.Text = VB6.Format(ComAnalysis.tempSysSnp, "0.000000E+00")
        Else
            P_Snp.Text = VB6.Format(ComAnalysis.tempSysSnp, "#####0.000000")
        End If
        P_Snp.Text = VB6.Format(P_Snp.Text, "@@@@@@@@@@@@@@@@")

        ' AstopSet runs last and reads ComAnalysis.tempSAY1 and tempSCY0, after ApertSet and
        ' FieldSet have run.
        ApertSet()
        FieldSet()
        AstopSet()

    End Sub

End Class
