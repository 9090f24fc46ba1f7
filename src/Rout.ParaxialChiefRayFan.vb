' Builds and shows text reports for the Rout form, choosing English when ComAnalysis.Language is
' "ENG" and Japanese otherwise. ParaRayOut draws the paraxial setup text and the paraxial ray
' trace onto DrawP, taking their text from ParaRayClip0 and ParaRayClip1. RayFobOut draws a chief
' ray table on the form itself from DEFINI.DataMemory and ComAnalysis.IERRAY. FanClip assembles
' chief ray and fan text and can copy it to the clipboard. Each routine shows a wait cursor and
' restores it on both its normal and its error exit.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class Rout
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Draws onto the graphics that AutoRedraw returns for DrawP, placing text blocks at offsets
	''' counted in multiples of one measured line height.
	''' </summary>
	Private Sub ParaRayOut()
		
		Dim MojiReturn As Single
		Dim Moji As String
		Dim Y, mm, aLL As Double
		Dim SaveFileName As String
		
		Dim G As Graphics = AutoRedraw(DrawP)
		Dim AA As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
		Dim Br1 As New SolidBrush(Color.Black)
        Dim ss As New SizeF(0, 0)
		
		'UPGRADE_ISSUE: Global エラー処理ステートメント は、アップグレードされていません。 詳細は、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'をクリックしてください。
		On Error GoTo ERROR_Renamed
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		' DrawP is reset to 2000 by 3000 before each run, so its height can only grow from that
		' base, at the check below.
		DrawP.Top = 0
		DrawP.Left = 0
		DrawP.Width = 2000
		DrawP.Height = 3000
		G.Clear(Color.White)
		
		If ComAnalysis.Language = "ENG" Then
			Me.Text = "Paraxial Setup data"
		Else
			Me.Text = "近軸条件設定データ"
		End If
		
		Moji = DEFINI.LensHeadder
        ss = G.MeasureString(Moji, AA)

        Dim MojiLeft As Single
        Dim K1 As Double = ss.Width
        ' mm is the height of one line of LensHeadder in AA and is used as the line pitch for
        ' every vertical offset below.
        mm = ss.Height
		
		'近軸
		
		Y = MojiReturn + (mm * 1.1)
		' MojiReturn is still 0 here, so Y is 1.1 lines. aLL reserves 12 lines plus two per
		' surface. With mm = 14 and Msurf = 5, aLL = 15.4 + 14 * 22 = 323.4, which is under 3000,
		' so the height is unchanged.
		aLL = Y + (mm * (12 + DEFINI.Msurf * 2))
		
		If aLL >= DrawP.Height Then
			DrawP.Height = CInt(aLL)
		End If
		
		MojiLeft = 0
		MojiReturn = 31
		' The header goes at a fixed 31 pixels down, not at Y.
		G.DrawString(Moji, AA, Brushes.Black, MojiLeft, MojiReturn)

        If ComAnalysis.Language = "ENG" Then
            Moji = vbCrLf & "***** Paraxial Setup data *****" & vbCrLf
        Else
            Moji = vbCrLf & "***** 近軸条件設定データ *****" & vbCrLf
        End If

        MojiLeft = 0
        MojiReturn = MojiReturn + mm
        G.DrawString(Moji, AA, Brushes.Black, MojiLeft, MojiReturn)

        ' The box below draws whatever Moji holds after ParaRayClip0 returns. It starts two lines
        ' below the title just drawn.
        ParaRayClip0(Moji)
        MojiLeft = 0
        MojiReturn = MojiReturn + (mm * 2)


        ' The setup text has 14 lines, the last one the field values; the box leaves room for the
        ' form's font, a little taller than AA, and the ray trace heading follows 14 lines down.
        Dim rct As New Rectangle(MojiLeft, MojiReturn, 1000, mm * 15)
        Dim strFmt As New StringFormat
        Dim brs As New SolidBrush(Color.FromArgb(255, 0, 0, 255))
        Dim tabs() As Single = {10, 10, 10, 10, 10}

        ' Places tab stops at 10-unit offsets from the start of the line, so the tab-separated
        ' fields line up in columns.
        strFmt.SetTabStops(0, tabs)
        G.DrawString(Moji, Me.Font, Brushes.Black, rct, strFmt)


        Moji = ""
        If ComAnalysis.Language = "ENG" Then
            Moji = Moji & vbCrLf
            Moji = Moji & "***** Paraxial Raytrace *****" & vbCrLf
            Moji = Moji & vbCrLf
            ' RSet right-aligns each label in a field of fixed width: 37 and 32 characters in
            ' English, 30 and 30 in Japanese. This sets each label over its marginal-ray or
            ' chief-ray block.
            Moji = Moji & RSet("       ----Paraxial Marginal Ray----", 37) & RSet("----Paraxial Chif Ray-----", 32) & vbCrLf
        Else
            Moji = Moji & vbCrLf
            Moji = Moji & "***** 近軸光線追跡 *****" & vbCrLf
            Moji = Moji & vbCrLf
            Moji = Moji & RSet("----近軸軸上光線----", 30) & RSet("----近軸主光線-----", 30) & vbCrLf
        End If
        MojiLeft = 0
        MojiReturn = MojiReturn + (mm * 14)
        G.DrawString(Moji, AA, Brushes.Black, MojiLeft, MojiReturn)

        ' The trace table drawn next is whatever Moji holds after ParaRayClip1. It goes three
        ' lines below the heading's top.
        ParaRayClip1(Moji)
        MojiLeft = 0
		MojiReturn = MojiReturn + (mm * 3)
        G.DrawString(Moji, AA, Brushes.Black, MojiLeft, MojiReturn)
		
		'UPGRADE_WARNING: Screen プロパティ Screen.MousePointer には新しい既定プロパティが適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'をクリックしてください。
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		Exit Sub
ERROR_Renamed: 
		'UPGRADE_WARNING: Screen プロパティ Screen.MousePointer には新しい既定プロパティが適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'をクリックしてください。
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		' The error path resets the cursor and closes file number 9. It then picks the message by
		' Err.Number, where 76 means path not found.
		FileClose(9)
		
		If ComAnalysis.Language = "ENG" Then
			If Err.Number = 76 Then
                MsgBox("File Path not found.--Rout-ParaRayOut" & vbCrLf & SaveFileName, MsgBoxStyle.OkOnly, DEFINI.AppName)
			Else
                MsgBox("Unexpected Error ocurred.--Rout-ParaRayOut", MsgBoxStyle.OkOnly, DEFINI.AppName)
			End If
		Else
			If Err.Number = 76 Then
                MsgBox("パスが見つかりません。--Rout-ParaRayOut" & vbCrLf & SaveFileName, MsgBoxStyle.OkOnly, DEFINI.AppName)
			Else
                MsgBox("予期しないエラーが発生しました--Rout-ParaRayOut", MsgBoxStyle.OkOnly, DEFINI.AppName)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Sizes and shows the form, then builds one string of header, chief ray summary and a
	''' per-surface table, and draws it in a single call.
	''' </summary>
	Private Sub RayFobOut()
		
		Dim ErrCode As Short
		Dim Moji As String
        Dim SRT As String = ""
		Dim aLL, mm, GouLength As Double
		Dim ErrSurf, B1, iC As Short
		Dim Str2 As String = ""
		Dim Kei As Short
		Dim K As Double
		' Draws straight onto the form's surface. G, AA and Br1 are disposed on both the normal
		' and the error exit.
		Dim G As System.Drawing.Graphics = Me.CreateGraphics
		Dim AA As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
		Dim Br1 As New SolidBrush(Color.Black)
        Dim ss As New SizeF(0, 0)
		
		'UPGRADE_ISSUE: Global エラー処理ステートメント は、アップグレードされていません。 詳細は、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'をクリックしてください。
		On Error GoTo ERROR_Renamed
		'UPGRADE_WARNING: Screen プロパティ Screen.MousePointer には新しい既定プロパティが適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'をクリックしてください。
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		Me.Width = 500
		Me.Height = 400
		Me.Top = 50
		Me.Left = 50
		
		Me.Show()
        G.Clear(Color.White)

        If ComAnalysis.Language = "ENG" Then
            Me.Text = "Chief Ray"
        Else
            Me.Text = "主光線設定"
        End If
		
		'項目
        Moji = vbCrLf & DEFINI.LensHeadder & vbCrLf
		' The measured string has line breaks before and after the header, so mm spans more than
		' one text line. MojiReturn and aLL are scaled from that larger pitch.
		ss = G.MeasureString(Moji, AA)

        Dim MojiLeft, MojiReturn As Single
        Dim K1 As Single = ss.Width
        mm = ss.Height

        MojiLeft = 0
        MojiReturn = mm * 1.1 * 2

		aLL = MojiReturn + (mm * 1.1)
		' Compared in pixels with the form height below. With mm = 14, aLL = 30.8 + 15.4 = 46.2; with
		' MaxDataMemory = 20 that gives 1386 pixels.
		GouLength = aLL * DEFINI.MaxDataMemory * 1.5

		' The form height is only ever raised here, never reduced.
		If GouLength >= Me.Height Then
			Me.Height = CInt(GouLength)
		End If

		' ErrCode is not read from IERRAY until further down, so it is zero at this point and the
		' ChiefRayClip text is always included.
		If ErrCode = 0 Then
			SRT = ChiefRayClip()
			Moji = Moji & SRT & vbCrLf
		End If

		If ComAnalysis.Language = "ENG" Then
			Moji = Moji & "Chiefray trace data" & vbCrLf
		Else
			Moji = Moji & "主光線追跡データ" & vbCrLf
		End If

		' Twelve column labels, matching the Kei = 12 values printed on each row.
		Moji = Moji & " No."
		Moji = Moji & "    Y      "
		Moji = Moji & "    X      "
		Moji = Moji & "  YANG(DEG)"
		Moji = Moji & "  XANG(DEG)"
		Moji = Moji & "  OPL       "
		Moji = Moji & "  IANG(DEG) "
		Moji = Moji & "  RANG(DEG) "
		Moji = Moji & "√(X^2＋Y^2)"
		Moji = Moji & "    L      "
		Moji = Moji & "    K      "
		Moji = Moji & "    M      "

		' The code and its surface decide which single row, if any, is replaced by a message.
		ErrCode = ComAnalysis.IERRAY(1)
		ErrSurf = ComAnalysis.IERRAY(2)

		Moji = Moji & vbCrLf

        ' Rows run from surface 0 through Msurf inclusive. "@@@@@" right-aligns the index in five
        ' characters, so 3 becomes "    3".
        For B1 = 0 To DEFINI.Msurf
			
			SRT = VB6.Format(B1, "####0")
			SRT = VB6.Format(SRT, "@@@@@")
			Moji = Moji & SRT

			' Only the row equal to ErrSurf is replaced, and only if it comes before the last
			' surface. Rows after it still print their stored values. A code not listed here
			' leaves Str2 empty, so that row shows only its number.
			If ErrCode <> 0 And B1 = ErrSurf And B1 < DEFINI.Msurf Then
				If ComAnalysis.Language = "ENG" Then
					If ErrCode = 1 Then
						Str2 = "   Ray does not intersect the surface."
					End If
					If ErrCode = 2 Then
						Str2 = "   Not found the intersection with aspheric surface."
					End If
					If ErrCode = 4 Then
						Str2 = "   Total reflection at refractive surface."
					End If
					If ErrCode = 6 Then
						Str2 = "   Intersect out of aperture radius."
					End If
					If ErrCode = 7 Then
						Str2 = "   Intersect into obstruction radius."
					End If
					If ErrCode = 10 Then
						Str2 = "   Not found the chief ray of telecentric incident ray."
					End If
				Else
					If ErrCode = 1 Then
						Str2 = "   光線が面と交わりません"
					End If
					If ErrCode = 2 Then
						Str2 = "   非球面との交点が見つかりません"
					End If
					If ErrCode = 4 Then
						Str2 = "   屈折面で全反射しました"
					End If
					If ErrCode = 6 Then
						Str2 = "   有効径の外に入射しました"
					End If
					If ErrCode = 7 Then
						Str2 = "   遮蔽の中に入射しました"
					End If
					If ErrCode = 10 Then
						Str2 = "   入射光のテレセントリック指定時、有効径考慮した開口中心光線が見つかりません"
					End If
				End If
				Moji = Moji & Str2 & vbCrLf
			Else
				Kei = 12
				For iC = 1 To Kei
					K = DEFINI.DataMemory(B1, iC)
					' Zero is tested first because it would otherwise fall into the <= 0.00001
					' branch and print as 0.000E+00.
					If K = 0 Then
						SRT = VB6.Format(K, "####0.000000")
					Else
						' Very large or very small magnitudes switch to exponent form. For
						' example, 0.000005 gives "5.000E-06" and 123456 gives "1.235E+05", while
						' 12.5 stays fixed as "12.500000".
						If System.Math.Abs(K) >= 99999.99999 Or System.Math.Abs(K) <= 0.00001 Then
							SRT = VB6.Format(K, "0.000E+00")
						Else
							SRT = VB6.Format(K, "####0.000000")
						End If
					End If
					' The twelve "@" placeholders right-align each value in twelve characters, so
					' "12.500000" gets three leading spaces and the values line up under the
					' labels.
					SRT = VB6.Format(SRT, "@@@@@@@@@@@@")
					Moji = Moji & SRT
					If iC = Kei Then
						Moji = Moji & vbCrLf
					End If
				Next iC
			End If
        Next B1

        ' The whole table is drawn in one call, and the line breaks inside Moji make the rows.
        G.DrawString(Moji, AA, Brushes.Black, MojiLeft, MojiReturn)
		G.Dispose() : AA.Dispose() : Br1.Dispose()
		'UPGRADE_WARNING: Screen プロパティ Screen.MousePointer には新しい既定プロパティが適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'をクリックしてください。
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		Exit Sub
ERROR_Renamed: 
		'UPGRADE_WARNING: Screen プロパティ Screen.MousePointer には新しい既定プロパティが適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'をクリックしてください。
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		FileClose(9)
		If ComAnalysis.Language = "ENG" Then
			If Err.Number = 76 Then
                MsgBox("File Path not found.--Rout-RayFobOut", MsgBoxStyle.OkOnly, DEFINI.AppName)
			Else
                MsgBox("Unexpected Error ocurred.--Rout-RayFobOut", MsgBoxStyle.OkOnly, DEFINI.AppName)
			End If
		Else
			If Err.Number = 76 Then
                MsgBox("パスが見つかりません。--Rout-RayFobOut", MsgBoxStyle.OkOnly, DEFINI.AppName)
			Else
                MsgBox("予期しないエラーが発生しました--Rout-RayFobOut", MsgBoxStyle.OkOnly, DEFINI.AppName)
			End If
		End If
		G.Dispose() : AA.Dispose() : Br1.Dispose()
	End Sub

    ''' <summary>
    ''' Moji is ByRef, so the caller receives the built text in either mode.
    ''' </summary>
    Private Sub FanClip(ByRef Moji As String, ByVal WindowOutFlag As Integer)
        '                                                                    WindowOutFlag=0 out clipboard WindowOutFlag=1 out Windows
        Dim CMoji As String
        'UPGRADE_ISSUE: Global エラー処理ステートメント は、アップグレードされていません。 詳細は、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'をクリックしてください。
        On Error GoTo ERR
        'UPGRADE_WARNING: Screen プロパティ Screen.MousePointer には新しい既定プロパティが適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'をクリックしてください。
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Assigning Moji here replaces any text the caller passed in rather than appending to it.
        Moji = DEFINI.LensHeadder + vbCrLf + vbCrLf
        Moji = Moji & ChiefRayClip() + vbCrLf + vbCrLf

        '交点計算
        iFanClip(0, Moji)

        ' Only flag 0 takes the clipboard path. Any other value leaves the text in Moji for the
        ' caller.
        If WindowOutFlag = 0 Then
            'クリップボードへ
            My.Computer.Clipboard.Clear()
            ' The clipboard is cleared first, then set to the full text.
            My.Computer.Clipboard.SetText(Moji)

            'UPGRADE_WARNING: Screen プロパティ Screen.MousePointer には新しい既定プロパティが適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'をクリックしてください。
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            If ComAnalysis.Language = "ENG" Then
                CMoji = "Copied to clipboard." & vbCrLf
            Else
                CMoji = "クリップボードに表示内容をコピーしました。" & vbCrLf
            End If
            MsgBox(CMoji, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ' FanOut runs only after the user dismisses the message box.
            FanOut()

        End If

        'UPGRADE_WARNING: Screen プロパティ Screen.MousePointer には新しい既定プロパティが適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'をクリックしてください。
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' The error exit restores the cursor and shows no message. Moji keeps whatever text was built
' before the failure.
ERR:
        'UPGRADE_WARNING: Screen プロパティ Screen.MousePointer には新しい既定プロパティが適用されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'をクリックしてください。
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
End Class
