' Handles the Execute button of the Tansaku form. It first runs a drive-serial check, either
' in-process or through the CheckDrive.Common COM object depending on DLLflag, and ends the
' application if the result is below 2. It then reads the surface numbers and target values typed
' into the form into form-level fields. It checks them against Msurf, the per-surface tables Rn
' and PickCoef, and the power from GaussA, following the mode held in Mokuteki together with
' Gunsu, GunsuB or Kuridasitype. A failed check shows an English or Japanese message chosen by
' Language, focuses the offending box and returns. Only when every check for the active mode
' passes is Calc4GLensMove or TansakuOK called, with no arguments, after the fields have been
' filled.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class Tansaku
	Inherits System.Windows.Forms.Form
	
	
    Private Sub ExeCute_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExeCute.Click
        ' Option Strict Off lets work1 and work2, declared As Object, be compared directly with
        ' numbers below; those comparisons are resolved at run time.
        Dim work1 As Object
        Dim Message As String
        Dim i, j As Short
        Dim Cf3, Cm3, gG3zo, hH3zo, AACCRZO As Double
        Dim work2 As Object


        '20080226更新点 開始 機種チェックフラグ
        If DLLflag = 0 Then
            ' In-process check used when DLLflag is 0; its result lands in work1 exactly as the
            ' COM path's result does, so the test below covers both.
            work1 = Check2DriveSerial()
        Else
            Dim ComObjCheck2DriveSerial As New CheckDrive.Common

            ' IssueDateV and TermLimitV, passed here, are read right afterwards as OLE Automation
            ' date numbers through Date.FromOADate.
            work1 = ComObjCheck2DriveSerial.Check2DriveSerial(RelStageFlag,
            Language,
            UserInfo1,
            UserInfo2,
            UserInfo3,
            TermDates1,
            TermDates2,
            UserRandom,
            HostEther,
            IssueDateV,
            TermLimitV,
            BaseDateV)
        End If
        ' Any result below 2 (0, 1 or a negative value) ends the whole application at once with
        ' End, rather than just closing this form.
        If work1 < 2 Then
            End
        End If

        '20080226更新点 終了  機種チェックフラグ 

        '20080416更新点 開始  期限チェック追加


        If Date.FromOADate(TermLimitV) < DateValue(Now) Then

        ElseIf DateValue(Now) < Date.FromOADate(IssueDateV) Then

        End If

        '20080416更新点 終了  期限チェック追加


        UpdateTh.Visible = False

        'Restrictions
        If Mokuteki = 1 Then
            ' Gunsu is tested before GunsuB, so the 41 and 42 branches run only when Gunsu is
            ' neither 2 nor 3. If none of the four matches, mode 1 reads and checks nothing.
            If Gunsu = 2 Then
                ' Val takes the leading number of the text and gives 0 for non-numeric or empty
                ' text, so a blank box fails the lower bound. CShort rounds to the nearest even
                ' number, so "3.5" becomes 4, and it throws OverflowException outside the Short
                ' range.
                BariNbrV = CShort(Val(BariNbr.Text))
                ZtargetV = Val(Ztarget.Text)
                ' Valid surface numbers run from 1 to Msurf - 1; with Msurf = 10, 0 and 10 are
                ' rejected and 9 is accepted.
                If BariNbrV < 1 Or Msurf - 1 < BariNbrV Then
                    If Language = "ENG" Then
                        MsgBox("Surf Nbr is invalid.", , AppName)
                    Else
                        MsgBox("面番号が不適切です", , AppName)
                    End If
                    ' The fields assigned above keep the rejected values after this early return.
                    BariNbr.Focus()
                    Exit Sub
                End If
            ElseIf Gunsu = 3 Then
                FcsNbrV = CShort(Val(FcsNbr.Text))
                BariNbrV = CShort(Val(BariNbr.Text))
                BfGivenV = Val(BfGiven.Text)
                ZtargetV = Val(Ztarget.Text)
                If FcsNbrV < 1 Or Msurf - 1 < FcsNbrV Then
                    If Language = "ENG" Then
                        MsgBox("Surf Nbr is invalid.", , AppName)
                    Else
                        MsgBox("面番号が不適切です", , AppName)
                    End If
                    FcsNbr.Focus()
                    Exit Sub
                End If
                ' Surfaces must rise strictly: FcsNbr < BariNbr <= Msurf - 1. For example, FcsNbr
                ' 3 with Msurf 10 needs BariNbr from 4 to 9.
                If BariNbrV <= FcsNbrV Or Msurf - 1 < BariNbrV Then
                    If Language = "ENG" Then
                        MsgBox("Surf Nbr is invalid.", , AppName)
                    Else
                        MsgBox("面番号が不適切です", , AppName)
                    End If
                    BariNbr.Focus()
                    Exit Sub
                End If
            ElseIf GunsuB = 41 Then
                FcsNbrV = CShort(Val(FcsNbr.Text))
                BariNbrV = CShort(Val(BariNbr.Text))
                ' This mode adds a third number that must lie above BariNbr, giving FcsNbr <
                ' BariNbr < CompeNbr <= Msurf - 1.
                CompeNbrV = CShort(Val(CompeNbr.Text))
                BfGivenV = Val(BfGiven.Text)
                ZtargetV = Val(Ztarget.Text)
                If FcsNbrV < 1 Or Msurf - 1 < FcsNbrV Then
                    If Language = "ENG" Then
                        MsgBox("Surf Nbr is invalid.", , AppName)
                    Else
                        MsgBox("面番号が不適切です", , AppName)
                    End If
                    FcsNbr.Focus()
                    Exit Sub
                End If
                If BariNbrV <= FcsNbrV Or Msurf - 1 < BariNbrV Then
                    If Language = "ENG" Then
                        MsgBox("Surf Nbr is invalid.", , AppName)
                    Else
                        MsgBox("面番号が不適切です", , AppName)
                    End If
                    BariNbr.Focus()
                    Exit Sub
                End If
                If CompeNbrV <= BariNbrV Or Msurf - 1 < CompeNbrV Then
                    If Language = "ENG" Then
                        MsgBox("Surf Nbr is invalid.", , AppName)
                    Else
                        MsgBox("面番号が不適切です", , AppName)
                    End If
                    CompeNbr.Focus()
                    Exit Sub
                End If
            ElseIf GunsuB = 42 Then
                FcsNbrV = CShort(Val(FcsNbr.Text))
                BariNbrV = CShort(Val(BariNbr.Text))
                CompeNbrV = CShort(Val(CompeNbr.Text))
                ' This mode reads ObjGiven instead of Ztarget, so ZtargetV keeps whatever value it
                ' held before.
                ObjGivenV = Val(ObjGiven.Text)
                BfGivenV = Val(BfGiven.Text)
                If FcsNbrV < 1 Or Msurf - 1 < FcsNbrV Then
                    If Language = "ENG" Then
                        MsgBox("Surf Nbr is invalid.", , AppName)
                    Else
                        MsgBox("面番号が不適切です", , AppName)
                    End If
                    FcsNbr.Focus()
                    Exit Sub
                End If
                If BariNbrV <= FcsNbrV Or Msurf - 1 < BariNbrV Then
                    If Language = "ENG" Then
                        MsgBox("Surf Nbr is invalid.", , AppName)
                    Else
                        MsgBox("面番号が不適切です", , AppName)
                    End If
                    BariNbr.Focus()
                    Exit Sub
                End If
                If CompeNbrV <= BariNbrV Or Msurf - 1 < CompeNbrV Then
                    If Language = "ENG" Then
                        MsgBox("Surf Nbr is invalid.", , AppName)
                    Else
                        MsgBox("面番号が不適切です", , AppName)
                    End If
                    CompeNbr.Focus()
                    Exit Sub
                End If
            End If

        ElseIf Mokuteki = 11 And GunsuB = 43 Then
            '=== 20140731 修正 「標準面の集中度を手動設定」 START ===
            FcsNbrV = CShort(Val(FcsNbr.Text))
            ' Same three-number ordering as GunsuB 41 and 42, plus a step count read from
            ' MoveStepNbr.
            BariNbrV = CShort(Val(BariNbr.Text))
            CompeNbrV = CShort(Val(CompeNbr.Text))
            ObjGivenV = Val(ObjGiven.Text)
            BfGivenV = Val(BfGiven.Text)

            ' The step count is parsed like the surface numbers but is checked only after all
            ' three surface numbers pass. It must lie between 1 and 100 inclusive.
            MoveStepNbrV = CShort(Val(MoveStepNbr.Text))
            If FcsNbrV < 1 Or Msurf - 1 < FcsNbrV Then
                If Language = "ENG" Then
                    MsgBox("Surf Nbr is invalid.", , AppName)
                Else
                    MsgBox("面番号が不適切です", , AppName)
                End If
                FcsNbr.Focus()
                Exit Sub
            End If
            If BariNbrV <= FcsNbrV Or Msurf - 1 < BariNbrV Then
                If Language = "ENG" Then
                    MsgBox("Surf Nbr is invalid.", , AppName)
                Else
                    MsgBox("面番号が不適切です", , AppName)
                End If
                BariNbr.Focus()
                Exit Sub
            End If
            If CompeNbrV <= BariNbrV Or Msurf - 1 < CompeNbrV Then
                If Language = "ENG" Then
                    MsgBox("Surf Nbr is invalid.", , AppName)
                Else
                    MsgBox("面番号が不適切です", , AppName)
                End If
                CompeNbr.Focus()
                Exit Sub
            End If
            '=== 20140731 修正 END ===

            If MoveStepNbrV < 1 Or 100 < MoveStepNbrV Then
                If Language = "ENG" Then
                    MsgBox("The number of calculation steps should be >=1 and <=100.", , AppName)
                Else
                    MsgBox("計算ステップ数の下限は1、上限は100です", , AppName)
                End If
                MoveStepNbr.Focus()
                Exit Sub
            End If

        ElseIf Mokuteki = 2 Then
            ' BariNbr has no bound of its own here; it only has to be below CompeNbr, which may be
            ' at most Msurf - 1.
            BariNbrV = CShort(Val(BariNbr.Text))
            CompeNbrV = CShort(Val(CompeNbr.Text))
            ObjGivenV = Val(ObjGiven.Text)
            If CompeNbrV <= BariNbrV Or Msurf - 1 < CompeNbrV Then
                If Language = "ENG" Then
                    MsgBox("Last Surf Nbr is invalid.", , AppName)
                Else
                    MsgBox("最終面番号が不適切です", , AppName)
                End If
                CompeNbr.Focus()
                Exit Sub
            End If
            ' The start surface must not have Rn(n, 1) of magnitude 1, while the last surface
            ' must. Here -1 counts the same as 1, unlike the air-spacing checks further down,
            ' which compare with exactly 1.
            If Math.Abs(Rn(BariNbrV, 1)) = 1 Then
                If Language = "ENG" Then
                    MsgBox("1st Surf Nbr is invalid.", , AppName)
                Else
                    MsgBox("開始面番号が不適切です", , AppName)
                End If
                BariNbr.Focus()
                Exit Sub
            End If
            If Math.Abs(Rn(CompeNbrV, 1)) <> 1 Then
                If Language = "ENG" Then
                    MsgBox("Last Surf Nbr is invalid.", , AppName)
                Else
                    MsgBox("最終面番号が不適切です", , AppName)
                End If
                CompeNbr.Focus()
                Exit Sub
            End If

            ' CheckReflect receives the surface just before BariNbrV as its first argument, so the
            ' checked range starts one surface earlier than the entered start. Any nonzero result
            ' refuses the run.
            work2 = CheckReflect(BariNbrV - 1, CompeNbrV)
            If work2 <> 0 Then
                If Language = "ENG" Then
                    MsgBox("This function is not applied to the lens including reflective surface.")
                Else
                    MsgBox("反射面を含む系には適用できません。", , AppName)
                End If
                BariNbr.Focus()
                Exit Sub
            End If

        ElseIf Mokuteki = 3 And Kuridasitype = 0 Then
            BariNbrV = CShort(Val(BariNbr.Text))
            ZtargetV = Val(Ztarget.Text)
            ' Zero and magnitudes of 1.0E+08 or more are rejected: 99999999 passes, while 0 and
            ' -1.0E+08 fail.
            If ZtargetV = 0 Or Math.Abs(ZtargetV) >= 100000000.0 Then
                If Language = "ENG" Then
                    MsgBox("Object-Image distance is invalid.", , AppName)
                Else
                    MsgBox("物像間距離の指定が不適切です。", , AppName)
                End If
                Ztarget.Focus()
                Exit Sub
            End If

            i = 1 'Limits of Calculation
            j = BariNbrV
            ' GaussA runs from surface 1 to BariNbrV with 1 as its third argument and returns
            ' through its last four arguments. Only gG3zo is used, as the power that must not be
            ' zero.
            Call GaussA(i, j, 1, Cf3, Cm3, gG3zo, hH3zo)
            AACCRZO = gG3zo
            If Math.Abs(ZtargetV) >= 100000000.0 Then
                If Language = "ENG" Then
                    MsgBox("Object-Image distance is invalid.", , AppName)
                Else
                    MsgBox("物像間距離の指定が不適切です。", , AppName)
                End If
                Ztarget.Focus()
                Exit Sub
            End If
            If AACCRZO = 0 Then
                If Language = "ENG" Then
                    MsgBox("Power of the lens is zero.", , AppName)
                Else
                    MsgBox("レンズ系のパワーが 0 です。", , AppName)
                End If
                BariNbr.Focus()
                Exit Sub
            End If
        ElseIf Mokuteki = 3 And Kuridasitype = 1 Then
            BariNbrV = CShort(Val(BariNbr.Text))
            ZtargetV = Val(Ztarget.Text)
            ' BariNbrV is copied into work1, replacing the serial-check result, and is compared
            ' through late binding below.
            work1 = BariNbrV
            i = 1 'Limits of Calculation
            j = BariNbrV
            ' The allowed range is 2 to Msurf - 2, narrower than the 1 to Msurf - 1 used for mode
            ' 1. With Msurf = 10, only 2 through 8 pass.
            If work1 < 2 Or Msurf - 2 < work1 Then
                If Language = "ENG" Then
                    MsgBox("Surface Number is invalid.", , AppName)
                Else
                    MsgBox("繰り出し面番号が不適切です", , AppName)
                End If
                BariNbr.Focus()
                Exit Sub
            End If

            ' A nonzero PickCoef(n, 2) marks the spacing after surface n as picked up. The user is
            ' told to remove the pickup before this spacing can be used.
            If PickCoef(BariNbrV, 2) <> 0 Then
                If Language = "ENG" Then
                    Message = "Surface Number is invalid."
                    Message = Message & vbNewLine & "Pickup option shoud be removed."
                Else
                    Message = "繰り出し面間隔はピックアップ指定面です。"
                    Message = Message & vbNewLine & "ピックアップ指定の解除が必要です。"
                End If
                MsgBox(Message, , AppName)
                BariNbr.Focus()
                Exit Sub
            End If

            ' Rn must equal exactly 1 here; the messages call this an air spacing.
            If Rn(work1, 1) <> 1 Then
                If Language = "ENG" Then
                    MsgBox("Surface Number is invalid. " & "Surface with 'Air' space should be indicated.", , AppName)
                Else
                    MsgBox("繰り出し面間隔が空気間隔ではありません", , AppName)
                End If
                BariNbr.Focus()
                Exit Sub
            End If

            ' The front component is surfaces 1 to BariNbrV, and its power from gG3zo must be
            ' nonzero.
            Call GaussA(i, j, 1, Cf3, Cm3, gG3zo, hH3zo)
            AACCRZO = gG3zo
            If AACCRZO = 0 Then
                If Language = "ENG" Then
                    MsgBox("The power of Front component is zero.", , AppName)
                Else
                    MsgBox("前群のパワーが 0 です。", , AppName)
                End If
                BariNbr.Focus()
                Exit Sub
            End If
            ' Unlike the Kuridasitype 0 branch, a zero Ztarget is accepted here; only magnitudes
            ' of 1.0E+08 or more are refused.
            If Math.Abs(ZtargetV) >= 100000000.0 Then
                If Language = "ENG" Then
                    MsgBox("Object-Image distance is invalid (It should be finite value smaller than 1.0E+08).", , AppName)
                Else
                    MsgBox("物像間距離の指定が不適切(≧1.0E+08)です", , AppName)
                End If
                Ztarget.Focus()
                Exit Sub
            End If
        ElseIf Mokuteki = 4 Then
            BariNbrV = CShort(Val(BariNbr.Text))
            CompeNbrV = CShort(Val(CompeNbr.Text))
            ZtargetV = Val(Ztarget.Text)
            i = BariNbrV
            j = CompeNbrV
            ' Both ends of the inner component must lie in 2 to Msurf - 2, and the end must come
            ' strictly after the start. For example, i = 3 and j = 3 fails the j <= i test.
            If i < 2 Or Msurf - 2 < i Then
                If Language = "ENG" Then
                    MsgBox("1st surface number of Inner Component is invalid.", , AppName)
                Else
                    MsgBox("内部移動群の開始面番号が不適切です", , AppName)
                End If
                BariNbr.Focus()
                Exit Sub
            End If
            If j < 2 Or Msurf - 2 < j Then
                If Language = "ENG" Then
                    MsgBox("Last surface number of Inner Component is invalid.", , AppName)
                Else
                    MsgBox("内部移動群の終了面番号が不適切です", , AppName)
                End If
                CompeNbr.Focus()
                Exit Sub
            End If

            If j <= i Then
                If Language = "ENG" Then
                    Message = "Last surface number of Inner Component should be larger than 1st Surface number."
                Else
                    Message = "内部移動の終了面番号は開始面番号より大きいことが必要です。"
                End If
                MsgBox(Message, , AppName)
                BariNbr.Focus()
                Exit Sub
            End If

                    
            ' The spacing before the group is Rn(i - 1, 1) and the one after it is Rn(j, 1); both
            ' must be exactly 1, which the messages call air.
            If Rn(i - 1, 1) <> 1 Or Rn(j, 1) <> 1 Then
                If Language = "ENG" Then
                    MsgBox("Medium before or after indicated component is not 'Air'.", , AppName)
                Else
                    MsgBox("内部移動群の前後が空気間隔ではありません", , AppName)
                End If
                BariNbr.Focus()
                Exit Sub
            End If
        
            ' Power here covers only the group's own surfaces, i to j, not the whole system from
            ' surface 1.
            Call GaussA(i, j, 1, Cf3, Cm3, gG3zo, hH3zo)
            AACCRZO = gG3zo
            If AACCRZO = 0 Then
                If Language = "ENG" Then
                    MsgBox("The power of indicated Inner Component is zero.", , AppName)
                Else
                    MsgBox("内部移動群のパワーが 0 です。", , AppName)
                End If
                BariNbr.Focus()
                Exit Sub
            End If
            If Math.Abs(ZtargetV) >= 100000000.0 Then
                If Language = "ENG" Then
                    MsgBox("Object-Image distance is invalid (It should be finite value smaller than 1.0E+08).", , AppName)
                Else
                    MsgBox("物像間距離の指定が不適切(≧1.0E+08)です", , AppName)
                End If
                Ztarget.Focus()
                Exit Sub
            End If

            ' Pickup is checked on the same two spacings, i - 1 and j, that the air test used. It
            ' is the last check in this mode, after the power and distance checks.
            If PickCoef(i - 1, 2) <> 0 Or PickCoef(j, 2) <> 0 Then
                If Language = "ENG" Then
                    Message = "Thickness before or after indicated component is specified by Pickup Option. "
                    Message = Message & "Those option should bu removed."
                Else
                    Message = "内部移動群の前あるいは後の面間隔は"
                    Message = Message & vbNewLine & "ピックアップ指定されています。ピックアップ指定の解除が必要です。"
                End If
                MsgBox(Message, , AppName)
                BariNbr.Focus()
                Exit Sub
            End If

        End If

        ' Dispatch tests Gunsu, while the mode 11 validation above tests GunsuB = 43, so the two
        ' conditions are independent. Every other case, including mode 11 with any other Gunsu,
        ' goes to TansakuOK.
        If Mokuteki = 11 And Gunsu = 4 Then
            '=== 20150810 修正 START ===
            Call Calc4GLensMove()
            '=== END ===
        Else
            TansakuOK()
        End If


    End Sub
End Class
