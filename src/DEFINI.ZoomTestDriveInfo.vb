' Combines three groups of routines that share module-level state. ZoomTest feeds the outputs of
' Gauss and the Th, Bt and TTL arrays into a quadratic and reports which of its two roots lies
' closer to a reference value. The surface helpers fill the per-surface Clap, CAcom and SPCom
' entries from other per-surface arrays, and only the non-Optim variants copy the results into
' rows of the MIVIRO Lens grid that are offset by Nwave. The drive and file routines create a
' Scripting.FileSystemObject late-bound and show what they read in a message box.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module DEFINI
	Sub ZoomTest(ByVal iA As Short, ByVal iB As Short, ByVal iC As Short, ByVal iD As Short, ByVal jA As Short, ByVal jB As Short, ByVal jC As Short, ByVal jD As Short, ByRef ZtestType As Short)
		Dim sP1, sP2, h1, h2, g1, g2, Pw, P1, P2, Wpw2, A3, B3, TtBefor, Wpw, H, BtAfter, BtBefor, A4, Rrr, Rirr, Wpw4, P1p, q1, g2p, q1p, q2p As Double
		' With Gunsu 2 and a zero Th(0), no root is computed and ZtestType returns 9.
		If (Gunsu = 2) And (Th(0) = 0) Then
			ZtestType = 9
			Exit Sub
		End If
		If (iD <> jD) Then
			' Gauss leaves BtBefor, A4, Rrr and Rirr for use here, and each later Gauss call
			' overwrites them. For example, Rrr -0.5, Rirr 1, BtBefor 1 and Bt(0) 4 give Pw 2, P1
			' 0 and P2 0, so BtAfter is 1/(1/2 - 1/4) = 4.
			Gauss(iD, jD, BtBefor, A4, Rrr, Rirr)
			If (Rrr <> 0) Then
				Pw = -1 / Rrr
				P1 = (Rirr - 1) / Rrr
				P2 = (1 - BtBefor) / Rrr
				TtBefor = Bt(0)
				BtAfter = 1 / Pw - 1 / (TtBefor - P2)
				BtAfter = 1 / BtAfter - P1
			Else
				TtBefor = Bt(0)
				BtAfter = -(TtBefor + TTL(4))
			End If
		Else
			TtBefor = Bt(0)
			BtAfter = -TtBefor
		End If
		If (Gunsu = 4) Or (Gunsu = 2.4) Then
			Gauss(iA, jB, BtBefor, A4, Rrr, Rirr)
			If (Rrr <> 0) Then
				Wpw = -(BtBefor / Rrr)
				If (Th(0) <> 0) Then
					Wpw4 = -Rrr
					h1 = (Rirr - 1) / Rrr
					h2 = (1 - BtBefor) / Rrr
					Wpw = h2 + 1 / (Wpw4 - 1 / (Th(0) + h1))
				End If
			Else
				' Only a warning is shown here and execution continues with Wpw still 0.
				MsgBox("A-B群後のパワーが0です。データ,面番号をﾁｪｯｸして下さい。")
			End If
		End If
		If (Gunsu = 2) And (Th(0) <> 0) Then
			P1p = TTL(0) + Th(0) + Bt(0)
		ElseIf (Gunsu = 2.4) And (Th(0) <> 0) Then 
			' Th(0) is added and then subtracted again, so it cancels out of Wpw2.
			Wpw2 = TTL(0) + Th(0) + Bt(0) - TTL(2) - Wpw - Th(0)
		ElseIf (Gunsu = 4) Then 
			Wpw2 = TTL(0) - TTL(1) - TTL(2) - Th(jA) - Wpw - BtAfter - TTL(4)
		Else
		End If
		If (Gunsu = 2) And (Th(0) <> 0) Then
			Gauss(iB, jC, BtBefor, A4, Rrr, Rirr)
			g1 = (Rirr - 1) / Rrr
			g2 = (1 - BtBefor) / Rrr
			A3 = -Rrr
			B3 = P1p
			BtBefor = B3 - TTL(2) - TTL(3) - Th(jB)
			A4 = g1 - BtBefor + g2
			Rrr = -((BtBefor + g1 - g2) / A3)
			Rrr = g1 * (g2 - BtBefor) - Rrr
			' Taking the absolute value keeps Math.Sqrt from receiving a negative input, so a
			' negative discriminant is handled as its magnitude.
			Rirr = Math.Abs(A4 * A4 - 4 * Rrr)
		End If
		If (Gunsu = 4) Or (Gunsu = 2.4) Then
			Gauss(iC, jC, BtBefor, A4, Rrr, Rirr)
			g1 = (Rirr - 1) / Rrr
			g2 = (1 - BtBefor) / Rrr
			A3 = -Rrr
			B3 = Wpw2
			BtBefor = B3 - TTL(3)
			A4 = g1 - BtBefor + g2
			Rrr = -((BtBefor + g1 - g2) / A3)
			Rrr = g1 * (g2 - BtBefor) - Rrr
			Rirr = Math.Abs(A4 * A4 - 4 * Rrr)
		End If
		H = (-A4 + Math.Sqrt(Rirr)) / 2
		q1p = BtBefor - H
		' For Gunsu 2 each root is compared with Bt(0), while for Gunsu 4 or 2.4 it is shifted by
		' Wpw and compared with Th(jB).
		If (Gunsu = 2) Then sP1 = Math.Abs(q1p - TtBefor)
		If (Gunsu = 4) Or (Gunsu = 2.4) Then
			q1 = Wpw + H
			sP1 = System.Math.Abs(q1 - Th(jB))
		End If
		H = (-A4 - Math.Sqrt(Rirr)) / 2
		q2p = BtBefor - H
		If (Gunsu = 2) Then sP2 = Math.Abs(q2p - TtBefor)
		If (Gunsu = 4) Or (Gunsu = 2.4) Then
			g2p = Wpw + H
			sP2 = System.Math.Abs(g2p - Th(jB))
		End If
		' Ties choose 1. When Gunsu is not 2, 4 or 2.4, sP1 and sP2 both stay 0, so the result is
		' also 1.
		ZtestType = 1
		If (sP1 > sP2) Then ZtestType = 2
	End Sub
	
	Public Sub ShowDriveList()
		Dim s As String
		Dim fs, d, dc, sn
		s = ""
		'UPGRADE_WARNING: オブジェクト fs の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		fs = CreateObject("Scripting.FileSystemObject")
		'UPGRADE_WARNING: オブジェクト fs. の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		dc = fs.Drives
		For	Each d In dc
			' Each drive adds one line in the form "letter - name".
			s = s & d.DriveLetter & " - "
			'UPGRADE_WARNING: オブジェクト d.DriveType の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
			If d.DriveType = 3 Then
				'UPGRADE_WARNING: オブジェクト d.ShareName の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
				sn = d.ShareName
			Else
				'UPGRADE_WARNING: オブジェクト d.VolumeName の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
				sn = d.VolumeName
			End If
			s = s & sn & vbCrLf
		Next 
		MsgBox(s, , AppName)
	End Sub
	
	Public Sub ShowDriveType(ByRef drvpath As Object)
		Dim d, fs, MyVar
		Dim s As String
		s = ""
		'UPGRADE_WARNING: オブジェクト fs の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		fs = CreateObject("Scripting.FileSystemObject")
		'UPGRADE_WARNING: オブジェクト fs.GetDrive() の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		d = fs.GetDrive(drvpath)
		'UPGRADE_WARNING: オブジェクト d.DriveType の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		Select Case d.DriveType
			Case 0
				s = "不明"
			Case 1
				s = "リムーバブル ディスク"
			Case 2
				s = "ハード ディスク"
			Case 3
				s = "ネットワーク ドライブ"
			Case 4
				s = "CD-ROM"
			Case 5
				s = "RAM ディスク"
		End Select
		'UPGRADE_WARNING: オブジェクト d.DriveLetter の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		MyVar = "ドライブ " & d.DriveLetter & ": - " & s
		MsgBox(MyVar, , AppName)
	End Sub
	
	Public Sub ShowVolumeInfo(ByRef drvpath As Object)
		Dim d, fs, MyVar
		'UPGRADE_WARNING: オブジェクト fs の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		fs = CreateObject("Scripting.FileSystemObject")
		'UPGRADE_WARNING: オブジェクト fs.GetAbsolutePathName() の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		'UPGRADE_WARNING: オブジェクト fs.GetDriveName() の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		'UPGRADE_WARNING: オブジェクト fs.GetDrive() の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		d = fs.GetDrive(fs.GetDriveName(fs.GetAbsolutePathName(drvpath)))
		'UPGRADE_WARNING: オブジェクト d.VolumeName の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		'UPGRADE_WARNING: オブジェクト d.DriveLetter の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		MyVar = "ドライブ " & d.DriveLetter & ": - " & d.VolumeName
		MsgBox(MyVar, , AppName)
	End Sub
	
	Public Sub ShowFileAccessInfo(ByRef filespec As Object)
		Dim f, fs
		Dim MyVar
		'UPGRADE_WARNING: オブジェクト fs の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		fs = CreateObject("Scripting.FileSystemObject")
		'UPGRADE_WARNING: オブジェクト fs.GetFile() の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		f = fs.GetFile(filespec)
		'UPGRADE_WARNING: オブジェクト f.Path の既定のプロパティを解決できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		MyVar = UCase(f.Path) & vbCrLf
		MyVar = MyVar & "作成日時: " & f.DateCreated & vbCrLf
		MyVar = MyVar & "最終アクセス日時: " & f.DateLastAccessed & vbCrLf
		MyVar = MyVar & "最終更新日時: " & f.DateLastModified
		MsgBox(MyVar, , "ファイル アクセス情報")
	End Sub
	
	Public Sub setCAcom(ByRef isurf As Integer)
		' A zero Uclap selects the automatic value from PACY and the "A" label. Any other value is
		' copied as it stands under the "U" label, and a nonzero IClap changes either label to its
		' "ON" form.
		If Uclap(isurf) = 0 Then
			Clap(isurf) = PACY(isurf)
			CAcom(isurf) = "A   "
			If IClap(isurf) <> 0 Then CAcom(isurf) = "A ON"
		Else
			Clap(isurf) = (Uclap(isurf))
			CAcom(isurf) = "U   "
			If IClap(isurf) <> 0 Then CAcom(isurf) = "U ON"
		End If
		' This cap applies only when cv is nonzero and both Conic and IASPV are zero. For example,
		' Clap 12 with Rd -10 becomes 10.
		If (cv(isurf) <> 0) And (Conic(isurf) = 0) And (IASPV(isurf) = 0) Then
			If Clap(isurf) > Math.Abs(Rd(isurf)) Then Clap(isurf) = Math.Abs(Rd(isurf))
		End If
		' Both values go into the column of this surface, in grid rows 5+Nwave+1 and 5+Nwave+2.
		My.Forms.MIVIRO.Lens(5 + Nwave + 1, isurf).Value = LenDot6format((Clap(isurf)))
		My.Forms.MIVIRO.Lens(5 + Nwave + 2, isurf).Value = CAcom(isurf)
	End Sub
	
	''' <summary>
	''' Follows the same rules as setCAcom but leaves the MIVIRO grid unchanged.
	''' </summary>
	Public Sub setCAcomOptim(ByRef isurf As Integer)
		If Uclap(isurf) = 0 Then
			Clap(isurf) = PACY(isurf)
			CAcom(isurf) = "A   "
			If IClap(isurf) <> 0 Then CAcom(isurf) = "A ON"
		Else
			Clap(isurf) = (Uclap(isurf))
			CAcom(isurf) = "U   "
			If IClap(isurf) <> 0 Then CAcom(isurf) = "U ON"
		End If
		If (cv(isurf) <> 0) And (Conic(isurf) = 0) And (IASPV(isurf) = 0) Then
			If Clap(isurf) > Math.Abs(Rd(isurf)) Then Clap(isurf) = Math.Abs(Rd(isurf))
		End If
	End Sub
	
	Public Sub SetSPcom(ByRef isurf As Integer)
		' The flags are appended in a fixed order, so a surface with nonzero Conic and nonzero
		' IobsV gets " AS OB".
		SPCom(isurf) = ""
		If (Conic(isurf) <> 0) Or (IASPV(isurf) <> 0) Then SPCom(isurf) = SPCom(isurf) & " AS"
		If IobsV(isurf) <> 0 Then SPCom(isurf) = SPCom(isurf) & " OB"
		' ITILT is reset to 0 here, so this variant never adds " DT" and it clears any previous
		' tilt setting for the surface.
		ITILT(isurf) = CShort(0)
		My.Forms.MIVIRO.Lens(5 + Nwave + 3, isurf).Value = SPCom(isurf)
	End Sub
	
	''' <summary>
	''' Unlike SetSPcom, this keeps ITILT as it is, appends " DT" when it is nonzero, and does not
	''' write to the grid.
	''' </summary>
	Public Sub SetSPcomOptim(ByRef isurf As Object)
		SPCom(isurf) = ""
		If (Conic(isurf) <> 0) Or (IASPV(isurf) <> 0) Then SPCom(isurf) = SPCom(isurf) & " AS"
		If IobsV(isurf) <> 0 Then SPCom(isurf) = SPCom(isurf) & " OB"
		If ITILT(isurf) <> 0 Then SPCom(isurf) = SPCom(isurf) & " DT"
	End Sub
	
	Public Sub ShowDriveInfo(ByRef drvpath As Object)
		Dim d, fs, MyVar
		Dim s As String
		s = ""
		fs = CreateObject("Scripting.FileSystemObject")
		d = fs.GetDrive(drvpath)
		Select Case d.DriveType
			Case 0
				s = "不明"
			Case 1
				s = "リムーバブル ディスク"
			Case 2
				s = "ハード ディスク"
			Case 3
				s = "ネットワーク ドライブ"
			Case 4
				s = "CD-ROM"
			Case 5
				s = "RAM ディスク"
		End Select
		MyVar = "ドライブ " & d.DriveLetter & ": - " & s
		' A second line reports whether the drive is ready.
		If d.IsReady Then
			MyVar = MyVar & vbCrLf & "ドライブの準備ができています。"
		Else
			MyVar = MyVar & vbCrLf & "ドライブの準備ができていません。"
		End If
		MsgBox(MyVar, , AppName)
	End Sub
	
	Public Sub showserial(ByRef drv As Object)
		Dim fs, MyVar
		fs = CreateObject("Scripting.FileSystemObject")
		' The serial number is shown in hexadecimal in a message box that has no title.
		MyVar = Hex(fs.GetDrive(drv).SerialNumber)
		MsgBox(MyVar)
		fs = Nothing
	End Sub
End Module
