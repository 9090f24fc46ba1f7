' Collects eleven object heights, eleven axial ray heights and a focus shift, checks that both
' columns fall strictly, stores them in ComAnalysis and runs CalcLongAbe, which fills
' ComAnalysis's PL arrays for the numeric window Rout or the graph window AbeDrawG2. CalcLongAbe
' traces a chief ray for each field point on the first wavelength, then one more trace per
' wavelength whose final height, taken against that chief ray, becomes PLColor. For the last point
' it also traces a fan of eleven rays whose crossing with the chief ray gives a longitudinal
' aberration. ExeButton_Click and GraphOut_Click share the same checks and must store PLObjY,
' PLAxialY and TempObjHtRates before calling CalcLongAbe. The text boxes share one pattern: Enter
' saves the text in Tag for Escape, Return and Leave reformat the number, and arrow keys move
' focus through the grid.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class RayEval3
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' For field points 1 to 11 and wavelengths 1 to Nwave, fills the chief-ray results PLAstY,
	''' PLAstX and PLDist, the heights PLColor and the error codes. For point 11 only, it also fills
	''' PLFanDY, PLFanDYA, PLFanLAY, PLFanYref and the fan error arrays.
	''' </summary>
	Private Sub CalcLongAbe()
        ' RayInterFace is set to 1 and to 0 inside the loops, so the caller's value is kept here
        ' and put back after both loops finish.
        ComAnalysis.tempRayInterFace = ComAnalysis.RayInterFace
		Dim SAY As Double
		Dim Msurfa, Wave, ICENTa As Short
		Dim Hol2, Ico, Ray0Check As Short
		Dim ConvergeP, DIST1 As Double
		Dim OldObjY, OldObjX As Double
		Dim OldZsub As Double
		Dim Zsub As Double
		Dim OldObjY_F, OldObjX_F As Double
		Dim Hol3, Hol4 As Double
		' Msurfa is the field-point index 1 to 11, matching the eleven ObjY and AxialY cells.
		For Msurfa = 1 To 11
			For Wave = 1 To DEFINI.Nwave
				' Reset at the start of each wavelength's pass, so a failed trace leaves 0 here
				' rather than the previous run's value.
				ComAnalysis.PLColor(Wave, Msurfa) = 0
				' The chief ray is traced only on the first wavelength, and the ChiefMemory saved
				' there is the reference for every later wavelength of the same point.
				If Wave = 1 Then
					'The 1th ray trace is performed; i.e. chief ray trace
					SAY = ComAnalysis.PLObjY(Msurfa)
					' With ray aiming and an object distance of magnitude 1e8 or more, the
					' fraction is replaced by the tangent ratio the callers stored; e.g. FANG 20
					' and PLObjY 0.5 give tan(10°)/tan(20°) ≈ 0.4845 instead of 0.5.
					If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 100000000.0# Then SAY = ComAnalysis.TempObjHtRates(Msurfa)
					ComAnalysis.PLChiefErCode(Msurfa) = 0
					ComAnalysis.PLChiefErSurf(Msurfa) = 0
					ComAnalysis.PLAstY(Msurfa) = 0#
					ComAnalysis.PLAstX(Msurfa) = 0#
					ComAnalysis.PLDist(Msurfa) = 0#
					' RayObjYtemp keeps the unscaled fraction, while OldObjY is the fraction times
					' SCY0 and is passed to every trace call for this point.
					ComAnalysis.RayObjYtemp = SAY
					ComAnalysis.RayObjXtemp = 0#
					OldObjY = SAY * ComAnalysis.SCY0
					OldObjX = 0#
					OldZsub = 0#
					'&&&&&&&& defocus 　　20/02/14 *** 
					ComAnalysis.DefocusZ = Val(Parm1Box.Text)
					Zsub = ComAnalysis.DefocusZ
					' ********************************

					ComAnalysis.RayInterFace = 1 'Chief Ray
					ComAnalysis.PLChiefErCode(Msurfa) = 0
					ComAnalysis.PLChiefErSurf(Msurfa) = 0
					DEFINI.Nstop = ComAnalysis.ASTOP
					ComAnalysis.ICENT = 1
					Hol2 = 0
					Ray0Check = 1
					ConvergeP = 0#
					DIST1 = 0#
					' MsgEraceState is 1 only for the duration of a ChiefTrace call and is dropped
					' back to 0 right after.
					ComAnalysis.MsgEraceState = 1
					ComAnalysis.ChiefTrace(OldObjY, OldObjX, OldZsub, Wave, ConvergeP, DIST1, Ray0Check) 'Convergence of the  Ch. Ray
					ComAnalysis.MsgEraceState = 0

					' A nonzero IERRAY(1) marks the point with code and surface 999 and leaves the
					' Wave loop, so no later wavelength and no fan is traced for this point; the
					' Msurfa loop goes on to the next point.
					If ComAnalysis.IERRAY(1) <> 0 Then
						ComAnalysis.PLChiefErCode(Msurfa) = 999
						ComAnalysis.PLChiefErSurf(Msurfa) = 999
						Exit For
					End If
					' TFS, SFS and DIST are read straight after the chief trace, so they hold the
					' values that trace left.
					ComAnalysis.PLAstY(Msurfa) = ComAnalysis.TFS
					ComAnalysis.PLAstX(Msurfa) = ComAnalysis.SFS
					ComAnalysis.PLDist(Msurfa) = ComAnalysis.DIST
					' Snapshot of the thirteen ray values at the last surface Msurf; index 1 is
					' used below as the chief height and index 4 as its angle in degrees.
					For ICENTa = 0 To 12
						DEFINI.ChiefMemory(ICENTa) = ComAnalysis.Ray(DEFINI.Msurf, ICENTa)
					Next ICENTa
				End If

				ComAnalysis.RayInterFace = 0 'fan ray
				DEFINI.Nstop = ComAnalysis.ASTOP
				Hol2 = 0
				Ico = 1
				Ray0Check = 0

                ' Every branch except the telecentric one with ASTOP 0 sets the pupil coordinates
                ' to 0, because the products with 0# are 0; that one uses the object coordinates.
                ' With ray aiming the trace is a second ChiefTrace with Ray0Check 0; otherwise
                ' only the last branch calls TSKEW, with Hol2 0.
                If ComAnalysis.RayAiming = 1 Then
                    OldObjY_F = 0#
                    OldObjX_F = 0#
                    ComAnalysis.MsgEraceState = 1
                    ComAnalysis.ChiefTrace(OldObjY, OldObjX, OldZsub, Wave, 0#, 0#, Ray0Check) 'Convergent of the Master Ray
                    ComAnalysis.MsgEraceState = 0
                ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP = 0 Then
                    OldObjY_F = OldObjY + 0# * ComAnalysis.SAY1
                    OldObjX_F = OldObjX + 0# * ComAnalysis.SAY1
                ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP <> 0 Then 'Add 18/11/09 *****
                    OldObjY_F = 0# * ComAnalysis.SAY0
                    OldObjX_F = 0# * ComAnalysis.SAY0
                ElseIf ComAnalysis.ASTOP = 0 Then
                    OldObjY_F = 0# * ComAnalysis.SAY1
                    OldObjX_F = 0# * ComAnalysis.SAY1
                Else
                    OldObjY_F = 0# * ComAnalysis.SAY0
                    OldObjX_F = 0# * ComAnalysis.SAY0
                    ComAnalysis.TSKEW(Wave, Hol2, OldObjY, OldObjX, OldZsub, OldObjY_F, OldObjX_F, Ico, Ray0Check)
                End If

                ' The test reads whatever IERRAY the most recent trace call left.
                If ComAnalysis.IERRAY(1) = 0 Then ' 正常時
					If Wave = 1 Then
						' For the first wavelength the stored value is the chief height itself.
						' For the others it is the shift from that chief height; e.g. a chief
						' height of 2.000 and a height of 2.013 give 0.013.
						ComAnalysis.PLColor(Wave, Msurfa) = DEFINI.ChiefMemory(1)
					Else
						ComAnalysis.PLColor(Wave, Msurfa) = DEFINI.DataMemory(DEFINI.Msurf, 1) - DEFINI.ChiefMemory(1)
					End If
				Else ' 異常時
					' A failure here reuses PLChiefErCode and PLChiefErSurf, replacing the 0 set
					' for this point with the reported code and surface.
					ComAnalysis.PLChiefErCode(Msurfa) = ComAnalysis.IERRAY(1)
					ComAnalysis.PLChiefErSurf(Msurfa) = ComAnalysis.IERRAY(2)
				End If

				' The fan is traced only for point 11, the last cell, which key-in keeps at object
				' height 0.0, and it is traced once per wavelength.
				If Msurfa = 11 Then
					' Under ray aiming nothing is prepared here. With aplanatic aiming and ObjNA
					' above 0.1, AplanaticRef supplies YcosUp, YcosCen and XcosCen for each fan
					' ray below.
					If ComAnalysis.RayAiming = 1 Then
						'cos-rule 04/12/05***********
					ElseIf ComAnalysis.AplanaticAiming = 1 And ComAnalysis.ObjNA > 0.1 Then 'upper and lower ray aiming
						Call ComAnalysis.AplanaticRef(0#, 0#, 0#, ComAnalysis.YcosUp, ComAnalysis.YcosLo, ComAnalysis.XcosUp, ComAnalysis.XcosLo, ComAnalysis.YcosCen, ComAnalysis.XcosCen, ComAnalysis.Ycos0X)
					End If

					' ICENTa walks the eleven axial ray fractions PLAxialY(1..11), and each branch
					' turns a fraction into a pupil coordinate; e.g. without aiming and with ASTOP
					' nonzero, a fraction 0.5 with SAY0 4.0 gives 2.0.
					For ICENTa = 1 To 11
                        'OLD ******************************
                        '　ｻｰｷｭﾗｰ絞りへのコンバージョンはしない
                        If ComAnalysis.RayAiming = 1 Then
                            OldObjY_F = ComAnalysis.PLAxialY(ICENTa) * DEFINI.Clap(ComAnalysis.ASTOP)
                            OldObjX_F = 0#
                        ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP = 0 Then 'Add 18/11/09 *****
                            OldObjY_F = OldObjY + ComAnalysis.PLAxialY(ICENTa) * ComAnalysis.SAY1
                            OldObjX_F = OldObjX + 0# * ComAnalysis.SAY1
                        ElseIf ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP <> 0 Then 'Add 18/11/09 *****
                            OldObjY_F = ComAnalysis.PLAxialY(ICENTa) * ComAnalysis.SAY0
                            OldObjX_F = 0# * ComAnalysis.SAY0
                        ElseIf ComAnalysis.ASTOP = 0 Then
                            OldObjY_F = ComAnalysis.PLAxialY(ICENTa) * ComAnalysis.SAY1
                            OldObjX_F = 0# * ComAnalysis.SAY1
                        Else
                            OldObjY_F = ComAnalysis.PLAxialY(ICENTa) * ComAnalysis.SAY0
                            OldObjX_F = 0# * ComAnalysis.SAY0
                            '****************************************
                        End If
                        '***********************************************

                        Dim ConvergingP As Short
                        Dim hola As Double
                        ' The aiming branches below overwrite the pupil coordinate just set; with
                        ' neither ray aiming nor the aplanatic case, the value from above is
                        ' traced.
                        If ComAnalysis.RayAiming = 1 Then
                            ConvergingP = 0
                            ' Hol3 and Hol4 keep the pupil target before RayStop and are put back
                            ' into OldObjY_F and OldObjX_F after TSKEW. PLFanYref therefore
                            ' records the target, while TSKEW receives the plane offset.
                            Hol3 = OldObjY_F
                            Hol4 = 0#

                            If ComAnalysis.RayAimingEasy = 0 Or ComAnalysis.RayAiming = 1 Then
                                Call ComAnalysis.RayStop(1, OldObjY, OldObjX, OldZsub, Hol3, Hol4, ConvergingP, Ray0Check)
                                ' The traced pupil coordinate is PlaneYe and PlaneXe minus
                                ' PlaneYeCt and PlaneXeCt, as RayStop left them.
                                OldObjY_F = ComAnalysis.PlaneYe - ComAnalysis.PlaneYeCt
                                OldObjX_F = ComAnalysis.PlaneXe - ComAnalysis.PlaneXeCt
                            Else
                                ComAnalysis.RayStopEasy(Hol3, Hol4, OldObjY_F, OldObjX_F, ConvergingP)
                            End If

                        ElseIf ComAnalysis.AplanaticAiming = 1 And ComAnalysis.ObjNA > 0.1 Then 'add 09/01/10
                            Dim Dely1, DelX1, YDelCos As Double

                            ' Direction cosines: Y is the upper-rim cosine minus the centre
                            ' cosine, scaled by the fraction; X is the centre cosine; YDelCos is
                            ' the remaining sqrt(1 - x² - y²). A sum of squares above 1 makes Sqrt
                            ' return NaN.
                            Dely1 = (ComAnalysis.YcosUp - ComAnalysis.YcosCen) * ComAnalysis.PLAxialY(ICENTa)
                            DelX1 = ComAnalysis.XcosCen
                            YDelCos = Math.Sqrt(1.0# - (DelX1 ^ 2 + Dely1 ^ 2))
                            ' The offset is the distance Th(0)+EntPupil times the slope
                            ' Dely1/YDelCos, and flipping YDelCos for a negative distance keeps
                            ' the sign of Dely1; e.g. Dely1 0.6 and DelX1 0 give YDelCos 0.8, and
                            ' a distance of 100 or -100 both give 75.
                            If DEFINI.Th(0) + ComAnalysis.EntPupil < 0 Then YDelCos = -YDelCos
                            OldObjY_F = (DEFINI.Th(0) + ComAnalysis.EntPupil) * Dely1 / YDelCos
                            OldObjX_F = 0#
                        End If

                        ' A pupil coordinate of magnitude under 1e-5, as the 0.0 cell gives, is
                        ' traced as +0.00001, so a tiny negative value also becomes positive.
                        ' OldObjY_F itself is unchanged, so PLFanYref keeps the unclamped value.
                        hola = OldObjY_F
                        If Math.Abs(hola) < 0.00001 Then hola = 0.00001
                        ' Hol2 is 1 for these fan calls, whereas the per-wavelength TSKEW call
                        ' above passes 0.
                        Hol2 = 1
                        Call ComAnalysis.TSKEW(Wave, Hol2, OldObjY, OldObjX, OldZsub, hola, OldObjX_F, Ico, Ray0Check)
                        If ComAnalysis.RayAiming = 1 Then
                            OldObjY_F = Hol3
                            OldObjX_F = Hol4
                        End If
                        ' Errors are kept per wavelength and per ray, so one failed ray does not
                        ' stop the rest of the fan.
                        ComAnalysis.PLFanYErCode(Wave, ICENTa) = ComAnalysis.IERRAY(1)
                        ComAnalysis.PLFanYErSurf(Wave, ICENTa) = ComAnalysis.IERRAY(2)
                        ComAnalysis.PLFanYref(ICENTa) = OldObjY_F
                        ' The chief ray and this ray at the last surface have heights WZaa and
                        ' WZab and slopes WZac and WZad from their angles in degrees, and they
                        ' cross at -(height difference)/(slope difference); e.g. heights 0 and
                        ' 0.01 with slopes 0 and -0.1 give 0.1.
                        Dim WZaa, WZab, WZac, WZad As Double
                        WZaa = DEFINI.ChiefMemory(1)
                        WZab = ComAnalysis.Ray(DEFINI.Msurf, 1)
                        ' PLFanDY holds this ray's final height and PLFanDYA its final angle in
                        ' degrees, per wavelength and ray.
                        ComAnalysis.PLFanDY(Wave, ICENTa) = WZab
                        WZac = Math.Tan(DEFINI.ChiefMemory(4) * LibSpline.Pi() / 180#)
                        WZad = Math.Tan(ComAnalysis.Ray(DEFINI.Msurf, 4) * LibSpline.Pi() / 180#)
                        ComAnalysis.PLFanDYA(Wave, ICENTa) = ComAnalysis.Ray(DEFINI.Msurf, 4)
                        ' Equal slopes mean parallel rays with no crossing, so the value stays 0
                        ' instead of dividing by zero.
                        ComAnalysis.PLFanLAY(Wave, ICENTa) = 0#
                        If Not WZad = WZac Then ComAnalysis.PLFanLAY(Wave, ICENTa) = -(WZab - WZaa) / (WZad - WZac)
                    Next ICENTa
				End If
            Next Wave
		Next Msurfa

        '09.17.06*********
        ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace
	End Sub
    ''' <summary>
    ''' Clicking selects the whole cell, as Enter and every accepted key do, so the next key works
    ''' on the whole text.
    ''' </summary>
    Private Sub AxialY_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AxialY.Click
        Dim Index As Short = AxialY.GetIndex(sender)
        AxialY(Index).SelectAll()
    End Sub
    Private Sub AxialY_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles AxialY.Enter
        Dim Index As Short = AxialY.GetIndex(sender)
        ' Tag holds the text as it was on entry, and KeyUp restores it when Escape is pressed.
        AxialY(Index).Tag = AxialY(Index).Text
        AxialY(Index).SelectAll()
    End Sub

    ''' <summary>
    ''' Up and Down move within the column, Down from cell 10 goes to ExeButton, Right goes to
    ''' Parm1Box and Left to the ObjY cell of the same row. Any other key is marked handled.
    ''' </summary>
    Private Sub AxialY_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles AxialY.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = AxialY.GetIndex(eventSender)

        If KeyCode = System.Windows.Forms.Keys.Up Then
            '---------------------------------------------------------------
            '
            '　カーソル処理
            '
            If Index > 0 Then '２番目以降のセル
                AxialY(Index - 1).Focus() 'ひとつ上のセルにフォカスを移す
            ElseIf Index = 0 Then '１番目のセル
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            '---------------------------------------------------------------
            '
            '　カーソル処理
            '
            If Index < 10 Then  '１０番目以下のセル
                AxialY(Index + 1).Focus() 'ひとつ下のセルにフォカスを移す
            ElseIf Index = 10 Then '１１番目のセル（最後）
                ExeButton.Focus() 'ＯＫボタンにフォーカスを移す
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            '---------------------------------------------------------------
            '
            '　カーソル処理
            '
            Parm1Box.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            '---------------------------------------------------------------
            '
            '　カーソル処理
            '
            ObjY(Index).Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub AxialY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AxialY.KeyPress
        ' Every path ends with KeyAscii 0 and Handled set, so the TextBox never inserts the
        ' character itself; InpFloat does the editing.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = AxialY.GetIndex(eventSender)
        Dim ZLATa As Double
        ' Return formats as Leave does: 0 gives 0.000000; a magnitude of 100000 or more, or below
        ' 0.00001, uses 0.000000E+00, e.g. 123456 gives 1.234560E+05; anything else gets six
        ' decimals, e.g. 0.5 gives 0.500000. The sixteen @ signs then right-align the result in 16
        ' characters.
        If Chr(KeyAscii) = vbCr Then
            '------------------------------------------------------------------------------
            '
            '　　リターンキーが押された場合レンズデータを更新する

            TempText = ""
            ZLATa = Val(AxialY(Index).Text)
            If ZLATa = 0 Then
                AxialY(Index).Text = VB6.Format(ZLATa, "0.000000")
            ElseIf System.Math.Abs(ZLATa) >= 100000.0# Or System.Math.Abs(ZLATa) < 0.00001 Then
                AxialY(Index).Text = VB6.Format(ZLATa, "0.000000E+00")
            Else
                AxialY(Index).Text = VB6.Format(ZLATa, "#####0.000000")
            End If
            AxialY(Index).Text = VB6.Format(AxialY(Index).Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            '------------------------------------------------------------------------------
            '
            '　　キーインチェック
            '
            If Index = 0 Then
                If Language = "ENG" Then
                    MsgBox(" Not able to change for 1.0 axial ray height", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("軸上開口比率1.0のセルは変更入力ができません", MsgBoxStyle.OkOnly, AppName)
                End If
            ElseIf Index = 10 Then
                If Language = "ENG" Then
                    MsgBox(" Not able to change for 0.0 axial ray height", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("軸上開口比率0.0のセルは変更入力ができません", MsgBoxStyle.OkOnly, AppName)
                End If
                '------------------------------------------------------------------------------
                '
                '　　正常入力ライン
                '
            Else
                Call InpFloat(AxialY(Index), 16, Chr(KeyAscii), 1)
            End If
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        ' KeyAscii is 0 on every path above, so this always marks the key handled and reselects
        ' the cell.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            AxialY(Index).SelectAll()
        End If
    End Sub
    Private Sub AxialY_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AxialY.KeyUp
        Dim Index As Short = AxialY.GetIndex(sender)
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            '------------------------------------------------------------------------------
            '　エスケープキーが押された場合再表示を行う
            AxialY(Index).Text = CStr(AxialY(Index).Tag)
            AxialY(Index).SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Gives the same layout as Return, so the callers' Val reads every cell in one format; Load
    ''' also calls this to format the values it fills in.
    ''' </summary>
    Private Sub AxialY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AxialY.Leave
        Dim Index As Short = AxialY.GetIndex(eventSender)
        Dim ZLATa As Double
        TempText = ""
        ZLATa = Val(AxialY(Index).Text)
        If ZLATa = 0 Then
            AxialY(Index).Text = VB6.Format(ZLATa, "0.000000")
        ElseIf System.Math.Abs(ZLATa) >= 100000.0# Or System.Math.Abs(ZLATa) < 0.00001 Then
            AxialY(Index).Text = VB6.Format(ZLATa, "0.000000E+00")
        Else
            AxialY(Index).Text = VB6.Format(ZLATa, "#####0.000000")
        End If
        AxialY(Index).Text = VB6.Format(AxialY(Index).Text, "@@@@@@@@@@@@@@@@")
    End Sub
    Private Sub Close_Click()
        '------------------------------------------------------------------------------
        '　フォームを閉じる

        Me.Close()
        MIVIRO.Enabled = True
    End Sub

    ''' <summary>
    ''' Rout is closed along with this dialog, and MIVIRO is enabled again.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        '------------------------------------------------------------------------------
        '　フォームを閉じる

        Rout.Close()
        Me.Close()
        MIVIRO.Enabled = True
    End Sub

    Private Sub ExeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExeButton.Click
        Dim Msurfa As Short
        '-------------------------------------------------------
        '　物点のエラーチェック
        '
        For Msurfa = 2 To 11
            If Val(ObjY(Msurfa - 1).Text) >= Val(ObjY(Msurfa - 2).Text) Then
                If Language = "ENG" Then
                    MsgBox("Obj point must be set in decsending order.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("物点は降順に指定する必要があります", MsgBoxStyle.OkOnly, AppName)
                End If
                ObjY(Msurfa - 1).Focus()
                Exit Sub
            End If
        Next Msurfa
        '-------------------------------------------------------
        '
        '軸上開口比率
        '
        For Msurfa = 2 To 11
            If Val(AxialY(Msurfa - 1).Text) >= Val(AxialY(Msurfa - 2).Text) Then
                If Language = "ENG" Then
                    MsgBox("Axial ray height must be set in decsending order.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("軸上光線の開口高は降順に指定する必要があります", MsgBoxStyle.OkOnly, AppName)
                End If
                AxialY(Msurfa - 1).Focus()
                Exit Sub
            End If
        Next Msurfa

        ' Values are stored point by point, so if the field-angle check fails partway, the earlier
        ' points are already in PLObjY and PLAxialY.
        For Msurfa = 1 To 11
            ComAnalysis.PLObjY(Msurfa) = Val(ObjY(Msurfa - 1).Text)

            Dim Dim_O As Double
            ' For ray aiming with an object distance of magnitude 1e8 or more, the cell is a
            ' fraction of the field angle FANG. FANG times the fraction must stay below 90
            ' degrees, and TempObjHtRates gets tan(angle)/tan(FANG) for CalcLongAbe.
            If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 100000000.0# Then
                Dim_O = ComAnalysis.FANG * ComAnalysis.PLObjY(Msurfa)
                If Math.Abs(Dim_O) >= 90.0# Then
                    If Language = "ENG" Then
                        MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, AppName)
                    Else
                        MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, AppName)
                    End If
                    ObjY(Msurfa - 1).Focus()
                    Exit Sub
                End If
                Dim_O = Math.Tan(Dim_O * 3.14159265358979 / 180.0#) / Math.Tan(ComAnalysis.FANG * 3.14159265358979 / 180.0#)
                ComAnalysis.TempObjHtRates(Msurfa) = Dim_O
            End If
            ComAnalysis.PLAxialY(Msurfa) = Val(AxialY(Msurfa - 1).Text)
        Next Msurfa

        ComAnalysis.DefocusZ = Val(Parm1Box.Text)

        ' From here on, an error, including one raised inside CalcLongAbe, resets the cursor and
        ' shows a message; the checks above are outside this handler.
        On Error GoTo ErrorHandler
        Cursor.Current = Cursors.WaitCursor
        Call CalcLongAbe()
        ' The dialog is hidden rather than closed, so its entries remain for the next run. MIVIRO
        ' stays disabled while Rout is shown.
        Me.Visible = False
        ' With MIVIRO as owner, Rout stays above the main form while it is shown.
        Rout.Owner = MIVIRO
        Rout.Show()
        MIVIRO.Enabled = False
        ' LensDrawG is disabled only when LensDrawnFlag is 1, matching the checks in Load and on
        ' close.
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = False
        End If

        Cursor.Current = Cursors.Default 'ヘルプでカーソル復帰不良

        Exit Sub
ErrorHandler: 
        Cursor.Current = Cursors.Default
        If Language = "ENG" Then
            MsgBox("Unexpected Error--RayEval3.Exebutton_Click", MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました--RayEval3.Exebutton_Click", MsgBoxStyle.OkOnly, AppName)
        End If
    End Sub
    ''' <summary>
    ''' Up goes to Parm1Box and Right to GraphOut.
    ''' </summary>
    Private Sub ExeButton_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ExeButton.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            Parm1Box.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            GraphOut.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Joined in New. Fills the eleven object heights, the eleven axial ray heights and the
    ''' defocus from ComAnalysis (a lens file sets 1.0 down to 0.0 when it opens), in the format each
    ''' box uses on Leave, and keeps the main windows disabled until the dialog closes.
    ''' </summary>
    Private Sub RayEval3_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Msurfa As Short
        HelpProvider1.HelpNamespace = My.Application.Info.DirectoryPath & "\hlp\MIVIRO.chm"
        ' Captions switch to English only for ENG; otherwise the designer text stays.
        If Language = "ENG" Then
            Text = "Field Analysis"
            MenuClose.Text = "Close" : Help.Text = "Help"
            ExeButton.Text = "Numeric Output" : GraphOut.Text = "Graph Output" : CloseButton.Text = "Cancel"
            LabelP1.Text = "Focus Shift"
            MidashiLabel1.Text = "Object heights are fractions of the field, axial ray heights fractions of the aperture."
            ObjYLabel.Text = "Y Obj Ht" : Label1.Text = "Axial Ray Ht"
        End If
        ' Str puts a leading space before a non-negative number, and the Leave call right after
        ' reformats each value into the 16-character layout.
        For Msurfa = 1 To 11
            ObjY(Msurfa - 1).Text = Str(ComAnalysis.PLObjY(Msurfa)) : ObjY_Leave(ObjY(Msurfa - 1), eventArgs)
            AxialY(Msurfa - 1).Text = Str(ComAnalysis.PLAxialY(Msurfa)) : AxialY_Leave(AxialY(Msurfa - 1), eventArgs)
        Next Msurfa
        Parm1Box.Text = Str(ComAnalysis.DefocusZ) : Parm1Box_Leave(Parm1Box, eventArgs)
        ' FormClosed enables these again, but only when the user closes the dialog.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False
    End Sub

    Private Sub RayEval3_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Saves this dialog's position as an offset from MIVIRO.
        OutPY = Me.Top - MIVIRO.Top
        OutPX = Me.Left - MIVIRO.Left

        ' Only a user close re-enables MIVIRO and LensDrawG and returns focus to the saved Lens cell
        ' (LDcol, LDrow).
        If eventArgs.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
            MIVIRO.Enabled = True
            If LensDrawnFlag = 1 Then LensDrawG.Enabled = True
            MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
            MIVIRO.Lens.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same checks and storage as ExeButton_Click; the traced results then go to the graph window
    ''' AbeDrawG2 instead of Rout.
    ''' </summary>
    Private Sub GraphOut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GraphOut.Click
        '----------------------------------------------------------
        '　連続描画のための事前準備

        Dim Msurfa As Short
        Dim Dim_O As Double

        For Msurfa = 2 To 11
            If Val(ObjY(Msurfa - 1).Text) >= Val(ObjY(Msurfa - 2).Text) Then
                If Language = "ENG" Then
                    MsgBox("Obj point must be set in decsending order.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("物点は降順に指定する必要があります", MsgBoxStyle.OkOnly, AppName)
                End If
                ObjY(Msurfa - 1).Focus()
                Exit Sub
            End If
        Next Msurfa
        For Msurfa = 2 To 11
            If Val(AxialY(Msurfa - 1).Text) >= Val(AxialY(Msurfa - 2).Text) Then
                If Language = "ENG" Then
                    MsgBox("Axial ray height must be set in decsending order.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("軸上光線の開口高は降順に指定する必要があります", MsgBoxStyle.OkOnly, AppName)
                End If
                AxialY(Msurfa - 1).Focus()
                Exit Sub
            End If
        Next Msurfa

        For Msurfa = 1 To 11
            ComAnalysis.PLObjY(Msurfa) = Val(ObjY(Msurfa - 1).Text)
            If ComAnalysis.RayAiming = 1 And Math.Abs(DEFINI.Th(0)) >= 100000000.0# Then
                Dim_O = ComAnalysis.FANG * ComAnalysis.PLObjY(Msurfa)
                If Math.Abs(Dim_O) >= 90 Then
                    If Language = "ENG" Then
                        MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, AppName)
                    Else
                        MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, AppName)
                    End If
                    ObjY(Msurfa - 1).Focus()
                    Exit Sub
                End If
                Dim_O = Math.Tan(Dim_O * 3.14159265358979 / 180) / Math.Tan(ComAnalysis.FANG * 3.14159265358979 / 180)
                ComAnalysis.TempObjHtRates(Msurfa) = Dim_O
            End If
            ComAnalysis.PLAxialY(Msurfa) = Val(AxialY(Msurfa - 1).Text)
        Next Msurfa

        ComAnalysis.DefocusZ = Val(Parm1Box.Text)

        Cursor.Current = Cursors.WaitCursor
        Call CalcLongAbe()
        ' A manual start position lets the Top and Left set below take effect.
        AbeDrawG2.StartPosition = FormStartPosition.Manual
        ' AbeDrawG2 opens at the saved offset OutGX/OutGY from MIVIRO.
        AbeDrawG2.Top = MIVIRO.Top + OutGY
        AbeDrawG2.Left = MIVIRO.Left + OutGX
        AbeDrawG2.Width = 700
        AbeDrawG2.Height = 600

        ' In normal state the window is kept on the primary screen: a top or left of 50 or less
        ' becomes 50, and one at 85% of the screen size or more is pulled back by the window's
        ' size; e.g. on a screen 1080 pixels high, a top of 950 passes 918 and becomes 480. Each
        ' clamp also updates OutGY or OutGX, so the next opening uses the corrected offset.
        If AbeDrawG2.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            If AbeDrawG2.Top <= 50 Then
                AbeDrawG2.Top = 50
                OutGY = AbeDrawG2.Top - MIVIRO.Top
            End If
            If AbeDrawG2.Top >= (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.85) Then
                AbeDrawG2.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - AbeDrawG2.Height
                OutGY = AbeDrawG2.Top - MIVIRO.Top
            End If

            If AbeDrawG2.Left <= 50 Then
                AbeDrawG2.Left = 50
                OutGX = AbeDrawG2.Left - MIVIRO.Left
            End If
            If AbeDrawG2.Left >= (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.85) Then
                AbeDrawG2.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - AbeDrawG2.Width
                OutGX = AbeDrawG2.Left - MIVIRO.Left
            End If
        End If

        ' Maximizing is allowed, minimizing is not, and resizing stops at 400 by 300.
        AbeDrawG2.MaximizeBox = True
        AbeDrawG2.MinimizeBox = False
        AbeDrawG2.MinimumSize = New System.Drawing.Size(400, 300)

        ' As with the numeric output, the dialog is only hidden, and AbeDrawG2 is owned by MIVIRO
        ' and enabled before it is shown.
        Me.Visible = False
        AbeDrawG2.Owner = MIVIRO
        AbeDrawG2.Enabled = True
        AbeDrawG2.Show()
        Cursor.Current = Cursors.Default 'ﾍﾙﾌﾟでカーソル復帰不良
    End Sub

    ''' <summary>
    ''' Up goes to Parm1Box, Left to ExeButton and Right to CloseButton.
    ''' </summary>
    Private Sub GraphOut_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles GraphOut.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
            Parm1Box.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            ExeButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            CloseButton.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Sends a VK_F1 key-down and then a key-up through KeybdEvent, so the menu item acts as an F1
    ''' press.
    ''' </summary>
    Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
        Call KeybdEvent(VK_F1, 0, 0, 0)
        Call KeybdEvent(VK_F1, 0, KEYEVENTF_KEYUP, 0)
    End Sub

    ''' <summary>
    ''' Unlike CloseButton_Click, the menu also enables LensDrawG again when LensDrawnFlag is 1.
    ''' </summary>
    Sub MenuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MenuClose.Click
        '------------------------------------------------------------------------------
        '　フォームを閉じる

        Rout.Close()
        Me.Close()
        MIVIRO.Enabled = True
        If LensDrawnFlag = 1 Then
            LensDrawG.Enabled = True
        End If
    End Sub

    Private Sub ObjY_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ObjY.Click
        Dim Index As Short = ObjY.GetIndex(sender)
        ObjY(Index).SelectAll()
    End Sub

    Private Sub ObjY_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ObjY.Enter
        Dim Index As Short = ObjY.GetIndex(sender)
        ' Tag holds the text as it was on entry, and KeyUp restores it when Escape is pressed.
        ObjY(Index).Tag = ObjY(Index).Text
        ObjY(Index).SelectAll()
    End Sub

    ''' <summary>
    ''' Same moves as the AxialY column, except that Right goes to the AxialY cell of the same row;
    ''' Left has no branch, so it is marked handled like other keys.
    ''' </summary>
    Private Sub ObjY_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ObjY.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = ObjY.GetIndex(eventSender)
        If KeyCode = System.Windows.Forms.Keys.Up Then
            '---------------------------------------------------------------
            '
            '　カーソル処理
            '
            If Index > 0 Then '２番目以降のセル
                ObjY(Index - 1).Focus() 'ひとつ上のセルにフォカスを移す
            ElseIf Index = 0 Then '１番目のセル
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            '---------------------------------------------------------------
            '
            '　カーソル処理
            '
            If Index < 10 Then '１０番目以下のセル
                ObjY(Index + 1).Focus() 'ひとつ下のセルにフォカスを移す
            ElseIf Index = 10 Then '１１番目のセル（最後）
                ExeButton.Focus() 'ＯＫボタンにフォーカスを移す
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            '---------------------------------------------------------------
            '
            '　カーソル処理
            '
            AxialY(Index).Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same Return formatting and key filtering as AxialY_KeyPress; cells 0 and 10 hold the fixed
    ''' 1.0 and 0.0 object heights.
    ''' </summary>
    Private Sub ObjY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ObjY.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Short = ObjY.GetIndex(eventSender)
        Dim ZLATa As Double
        Dim Message As String
        If Chr(KeyAscii) = vbCr Then
            '------------------------------------------------------------------------------
            '
            '　　リターンキーが押された場合レンズデータを更新する

            TempText = ""
            ZLATa = Val(ObjY(Index).Text)
            If ZLATa = 0 Then
                ObjY(Index).Text = VB6.Format(ZLATa, "0.000000")
            ElseIf System.Math.Abs(ZLATa) >= 100000.0# Or System.Math.Abs(ZLATa) < 0.00001 Then
                ObjY(Index).Text = VB6.Format(ZLATa, "0.000000E+00")
            Else
                ObjY(Index).Text = VB6.Format(ZLATa, "#####0.000000")
            End If
            ObjY(Index).Text = VB6.Format(ObjY(Index).Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            '------------------------------------------------------------------------------
            '
            '　　キーインチェック
            '
            If Index = 0 Then
                If Language = "ENG" Then
                    MsgBox(" Not able to change to 1.0 objct field.", MsgBoxStyle.OkOnly, AppName)
                Else
                    Message = "物体高1.0のセルは変更入力ができません"
                    Message = Message & Chr(13) & Chr(10) & "1.0は[編集］メニューの［近軸条件の設定］で定義された"
                    Message = Message & Chr(13) & Chr(10) & "<視野指定>の値を指示します。"
                    MsgBox(Message, MsgBoxStyle.OkOnly, AppName)
                End If
            ElseIf Index = 10 Then
                If Language = "ENG" Then
                    MsgBox(" Not able to change to 0.0 objct field.", MsgBoxStyle.OkOnly, AppName)
                Else
                    MsgBox("物体高0.0のセルは変更入力ができません", MsgBoxStyle.OkOnly, AppName)
                End If
                '------------------------------------------------------------------------------
                '
                '　　正常入力ライン
                '
            Else
                Call InpFloat(ObjY(Index), 16, Chr(KeyAscii), 1)
            End If
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            ObjY(Index).SelectAll()
        End If
    End Sub
    Private Sub ObjY_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ObjY.KeyUp
        Dim Index As Short = ObjY.GetIndex(sender)
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            '------------------------------------------------------------------------------
            '　エスケープキーが押された場合再表示を行う
            ObjY(Index).Text = CStr(ObjY(Index).Tag)
            ObjY(Index).SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Same layout as the other cells, so ExeButton_Click and GraphOut_Click read every ObjY value
    ''' with Val in one format.
    ''' </summary>
    Private Sub ObjY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ObjY.Leave
        Dim Index As Short = ObjY.GetIndex(eventSender)
        Dim ZLATa As Double
        TempText = ""
        ZLATa = Val(ObjY(Index).Text)
        If ZLATa = 0 Then
            ObjY(Index).Text = VB6.Format(ZLATa, "0.000000")
        ElseIf System.Math.Abs(ZLATa) >= 100000.0# Or System.Math.Abs(ZLATa) < 0.00001 Then
            ObjY(Index).Text = VB6.Format(ZLATa, "0.000000E+00")
        Else
            ObjY(Index).Text = VB6.Format(ZLATa, "#####0.000000")
        End If
        ObjY(Index).Text = VB6.Format(ObjY(Index).Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub Parm1Box_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Parm1Box.Click
        Parm1Box.SelectAll()
    End Sub

    Private Sub Parm1Box_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Parm1Box.Enter
        Parm1Box.Tag = Parm1Box.Text
        Parm1Box.SelectAll()
    End Sub

    ''' <summary>
    ''' Up is caught but does nothing, Down goes to ExeButton and Left to the first AxialY cell;
    ''' other keys are marked handled.
    ''' </summary>
    Private Sub Parm1Box_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Parm1Box.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Up Then
        ElseIf KeyCode = System.Windows.Forms.Keys.Down Then
            ExeButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            AxialY(0).Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the grid cells, every key goes through InpFloat here, since the focus shift has no
    ''' fixed value.
    ''' </summary>
    Private Sub Parm1Box_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Parm1Box.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim ZLATa As Double
        If Chr(KeyAscii) = vbCr Then
            '------------------------------------------------------------------------------
            '
            '　　リターンキーが押された場合レンズデータを更新する

            TempText = ""
            ZLATa = Val(Parm1Box.Text)
            If ZLATa = 0 Then
                Parm1Box.Text = VB6.Format(ZLATa, "0.000000")
            ElseIf System.Math.Abs(ZLATa) >= 100000.0# Or System.Math.Abs(ZLATa) < 0.00001 Then
                Parm1Box.Text = VB6.Format(ZLATa, "0.000000E+00")
            Else
                Parm1Box.Text = VB6.Format(ZLATa, "#####0.000000")
            End If
            Parm1Box.Text = VB6.Format(Parm1Box.Text, "@@@@@@@@@@@@@@@@")
            KeyAscii = 0
        Else
            '------------------------------------------------------------------------------
            '
            '　　キーインチェック
            '
            Call InpFloat(Parm1Box, 16, Chr(KeyAscii), 1)
            KeyAscii = 0
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            Parm1Box.SelectAll()
        End If
    End Sub
    Private Sub Parm1Box_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Parm1Box.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            '------------------------------------------------------------------------------
            '　エスケープキーが押された場合再表示を行う
            Parm1Box.Text = CStr(Parm1Box.Tag)
            Parm1Box.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Same layout as the grid cells; ExeButton_Click, GraphOut_Click and CalcLongAbe all read this
    ''' box back with Val.
    ''' </summary>
    Private Sub Parm1Box_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Parm1Box.Leave
        Dim ZLATa As Double
        TempText = ""
        ZLATa = Val(Parm1Box.Text)
        If ZLATa = 0 Then
            Parm1Box.Text = VB6.Format(ZLATa, "0.000000")
        ElseIf System.Math.Abs(ZLATa) >= 100000.0# Or System.Math.Abs(ZLATa) < 0.00001 Then
            Parm1Box.Text = VB6.Format(ZLATa, "0.000000E+00")
        Else
            Parm1Box.Text = VB6.Format(ZLATa, "#####0.000000")
        End If
        Parm1Box.Text = VB6.Format(Parm1Box.Text, "@@@@@@@@@@@@@@@@")
    End Sub
End Class
