' Computes either multi-field ray fans or multi-field spot diagrams, chosen by the shared flag
' MultiComaSpot (0 for fans, 1 for spots). Each branch first packs its five object-height entries
' into a strictly descending list and counts them. When aiming wide-angle at an object with Th(0)
' of at least 10^8, it also turns each height into a tangent ratio. It then traces every field
' through external routines and checks the image-direction flags. Success sets RayInterFace to 11
' for fans or 2 for spots, and every failure ends at the error label, which sets iErrFlag and
' restores RayInterFace to its entry value.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class GraphReport
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' iErrFlag is ByRef and only ever set to 1 here, never cleared, so a caller that needs a clean
    ''' result should pass 0.
    ''' </summary>
    Private Sub SchemeCalcMultiFanSpot(ByRef iErrFlag As Short)

        On Error GoTo ERR_SchemeCalcMultiFanSpot

        'UPGRADE_WARNING: Screen プロパティは、新しいプロパティにアップグレードされました。 :"A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim sMsg As String
        Dim iv, iField, iobj As Short
        Dim dYobj As Double
        Dim dSpot As Double
        Dim dWork, dFanDefocus As Double
        Dim SavedRayInterFace As Short
        Dim ChkFlag As Short

        ' The error label restores this value; successful exits overwrite RayInterFace instead.
        SavedRayInterFace = RayInterFace

        If MultiComaSpot = 0 Then

            ' Keeps only entries that are strictly smaller than the last kept one, packing them to
            ' the front and counting them in NFanField. For example, 1.0, 0.7, 0.7, 0.5, 0 becomes
            ' 1.0, 0.7, 0.5, 0 with a count of 4, and slots past the count keep their old values.
            NFanField = 1
            'UPGRADE_WARNING: 構造体 FanObjYV の下限値を取得するコードが変更されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="8E5E04FD-EF15-468D-A25E-37D1F57A9E64"' をクリックしてください。
            FanObjYV(1) = FanObjYV(1)
            For iv = 2 To 5
                dYobj = FanObjYV(iv)
                If dYobj < FanObjYV(NFanField) Then
                    NFanField = NFanField + 1
                    FanObjYV(NFanField) = dYobj
                Else
                    FanObjYV(iv) = dYobj
                End If
            Next iv

            For iField = 1 To NFanField
                ' The height is a fraction of FANG in degrees. With FANG 20 and height 0.5 the
                ' angle is 10, giving tan 10 / tan 20 ≈ 0.4845. Any angle of 90 or more is refused
                ' before the tangent is taken.
                If RayAiming = 1 And Math.Abs(Th(0)) >= 10 ^ 8 Then
                    dWork = FANG * FanObjYV(iField)
                    If Math.Abs(dWork) >= 90 Then
                        If Language = "ENG" Then
                            MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, AppName)
                        Else
                            MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, AppName)
                        End If
                        iErrFlag = 1
                        GoTo ERR_SchemeCalcMultiFanSpot
                    End If
                    dWork = Math.Tan(dWork * 3.14159265358979 / 180) / Math.Tan(FANG * 3.14159265358979 / 180)
                    TempObjHtRates(iField) = dWork
                End If
            Next iField

            ' The source index stays 1 for every field. RayAiming 1 picks the wide-angle tracer;
            ' otherwise AplanaticAiming 0 picks the plain tracer and any other value picks the
            ' aplanatic one.
            For iField = 1 To NFanField
                iobj = 1

                If RayAiming = 1 Then
                    RayFanWideAngle(Me, iobj, iField)
                ElseIf AplanaticAiming = 0 Then
                    RayFanTrace(Me, iobj, iField)
                Else
                    RayFanAplanatic(Me, iobj, iField)
                End If

                ' This exit bypasses the error label, so iErrFlag is set here and
                ' RayInterFace stays 11.
                If ChiefRayError <> 0 Then
                    If Language = "ENG" Then
                        sMsg = "Chief ray no found for the field " & VB6.Format(FanObjYV(iField), "0.000000")
                    Else
                        sMsg = "物体高 " & VB6.Format(FanObjYV(iField), "0.000000") & " に対する主光線を追跡できません"
                    End If
                    MsgBox(sMsg, MsgBoxStyle.OkOnly, AppName)
                    iErrFlag = 1
                    RayInterFace = 11
                    'UPGRADE_WARNING: Screen プロパティは、新しいプロパティにアップグレードされました。 :"A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Exit Sub
                End If

                ' Stores ChiefMemory(1) as left by the trace just made for this field.
                FanChiefYheight(iField) = ChiefMemory(1)
            Next iField

            ChkFlag = 0
            ' Searches every field and wavelength, Y rays before X rays, and stops at the first
            ' positive direction flag.
            For iField = 1 To NFanField
                For iv = 1 To Nwave
                    For iobj = 1 To RayYNbrV
                        If FanYimgDirChk(iField, iv, iobj) > 0 Then
                            ChkFlag = 1
                            GoTo CHK_DirDone
                        End If
                    Next iobj
                    For iobj = 1 To RayXNbrV
                        If FanXimgDirChk(iField, iv, iobj) > 0 Then
                            ChkFlag = 1
                            GoTo CHK_DirDone
                        End If
                    Next iobj
                Next iv
            Next iField
CHK_DirDone:

            ' The direction note is treated as a failure, so RayInterFace returns to its saved
            ' value rather than becoming 11.
            If ChkFlag > 0 Then
                If Language = "ENG" Then
                    MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("(!注意!）像面に裏側から入射する光線があります。", MsgBoxStyle.OkOnly, AppName)
                End If
                ChkFlag = 0
                iErrFlag = 1
                GoTo ERR_SchemeCalcMultiFanSpot
            Else
                MultiComaSpot = 0
                RayInterFace = 11
                'UPGRADE_WARNING: Screen プロパティは、新しいプロパティにアップグレードされました。 :"A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If

        Else

            If MultiComaSpot = 1 Then

                ' Same descending packing as the fan branch, counted in MSPDobj.
                MSPDobj = 1
                'UPGRADE_WARNING: 構造体 SPDobjYV の下限値を取得するコードが変更されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="8E5E04FD-EF15-468D-A25E-37D1F57A9E64"' をクリックしてください。
                SPDobjYV(1) = SPDobjYV(1)
                For iv = 2 To 5
                    dYobj = SPDobjYV(iv)
                    If dYobj < SPDobjYV(MSPDobj) Then
                        MSPDobj = MSPDobj + 1
                        SPDobjYV(MSPDobj) = dYobj
                    Else
                        SPDobjYV(iv) = dYobj
                    End If
                Next iv

                For iobj = 1 To MSPDobj
                    If RayAiming = 1 And Math.Abs(Th(0)) >= 10 ^ 8 Then
                        dWork = FANG * SPDobjYV(iobj)
                        If Math.Abs(dWork) >= 90 Then
                            If Language = "ENG" Then
                                MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, AppName)
                            Else
                                MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, AppName)
                            End If
                            iErrFlag = 1
                            GoTo ERR_SchemeCalcMultiFanSpot
                        End If
                        dWork = Math.Tan(dWork * 3.14159265358979 / 180) / Math.Tan(FANG * 3.14159265358979 / 180)
                        TempObjHtRates(iobj) = dWork
                    End If
                Next iobj

                SPDstepV = SPDstepV
                ' A zero step falls back to half of |Th(Msurf)|, and then to Th(Msurf-1)/1000. For
                ' example, Th(Msurf) = 0 and Th(Msurf-1) = 50 give 0.05.
                If SPDstepV = 0 Then
                    SPDstepV = Math.Abs(Th(Msurf) / 2)
                End If
                If SPDstepV = 0 Then
                    SPDstepV = Th(Msurf - 1) / 1000
                End If

                ' Cleared before the loop and tested only after every height has been computed, so
                ' a single nonzero value left by any height triggers the note.
                ImageDirectionCheck = 0
                For iobj = 1 To MSPDobj
                    dYobj = SPDobjYV(iobj)
                    dFanDefocus = 0
                    ' In the wide-angle, distant-object case the tangent ratio computed above
                    ' replaces the raw height. The defocus passed is 0 in both cases.
                    If RayAiming = 1 And Math.Abs(Th(0)) >= 10 ^ 8 Then
                        dYobj = TempObjHtRates(iobj)
                        dFanDefocus = 0
                    End If
                    ' SPDcallFlag and ChkFlag are reset before each call. A nonzero iErrFlag after
                    ' the call ends the loop at that height.
                    SPDcallFlag = 2
                    ChkFlag = 0

                    dSpot = NMinterface.OptimSPDFunc2(iobj, dYobj, dFanDefocus, ChkFlag, iErrFlag)
                    If iErrFlag <> 0 Then
                        sMsg = "物体高 " & VB6.Format(dYobj, "0.000") & " に対する主光線を追跡できません。"
                        sMsg = sMsg & vbCrLf & "あるいは全系透過光線が無い波長があります。"
                        MsgBox(sMsg, MsgBoxStyle.OkOnly, AppName)
                        ' This message exists only in Japanese. The label reached next replaces
                        ' this RayInterFace value with the saved one.
                        RayInterFace = 2
                        'UPGRADE_WARNING: Screen プロパティは、新しいプロパティにアップグレードされました。 :"A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        iErrFlag = 1
                        GoTo ERR_SchemeCalcMultiFanSpot
                    End If
                Next iobj
                If ImageDirectionCheck > 0 Then
                    If Language = "ENG" Then
                        MsgBox("(!Note!）Ray intersects the image surface in oposite direction.", MsgBoxStyle.OkOnly, AppName)
                    Else
                        MsgBox("(!注意!）像面に裏側から入射する光線があります。", MsgBoxStyle.OkOnly, AppName)
                    End If
                    ImageDirectionCheck = 0
                    iErrFlag = 1
                    GoTo ERR_SchemeCalcMultiFanSpot
                End If
                ' Only reached when every height succeeded and no image-direction flag was left.
                RayInterFace = 2
                MultiComaSpot = 1
                'UPGRADE_WARNING: Screen プロパティは、新しいプロパティにアップグレードされました。 :"A9E4979A-37FA-4718-9994-97DD76ED70A7"'
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If

        End If

' Reached by On Error, by the explicit jumps and by that fall-through. It always sets iErrFlag
' and restores RayInterFace, and shows the unexpected-error message only for a run-time error
' or that fall-through.
ERR_SchemeCalcMultiFanSpot:

        iErrFlag = 1
        'UPGRADE_WARNING: Screen プロパティは、新しいプロパティにアップグレードされました。 :"A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        RayInterFace = SavedRayInterFace
        If Err.Number <> 0 Or (MultiComaSpot <> 0 And MultiComaSpot <> 1) Then
            MsgBox("予期しないエラーが発生しました--GraphReport.CalcMultiFanSpot", MsgBoxStyle.OkOnly, AppName)
        End If

    End Sub

End Class
