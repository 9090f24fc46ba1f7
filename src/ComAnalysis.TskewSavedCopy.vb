Option Strict Off
Option Explicit On

Partial Module ComAnalysis
	
	''' <summary>
	''' All parameters are late-bound Objects passed ByRef: FY, FX, FZ give the object point and Yr,
	''' Xr the aim point. PrinFlag nonzero allows the first-surface sag message, IAOCHK nonzero
	''' enables clipping, MemoSave = 1 copies the table into DataMemory, and IW selects the Rn
	''' column used for optical path.
	''' </summary>
	Public Sub TSKEW退避(ByRef IW As Object, ByRef IAOCHK As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Yr As Object, ByRef Xr As Object, ByRef MemoSave As Object, ByRef PrinFlag As Object)
		'
		'                             TSKEW
		'
		'     函数 :レイトレース
		'
		'     変数 :FY,FX  = 物点のX,Y座標
		'           FZ = 物点と光線の第1面の交点との距離
		'           1)面倒な打ち込みをはぶくため物点座標を (FY,FX)とする
		'           2)使いやすさのため物点を軸外とする
		'
		'
		'     一層深いSUBルーチン Call SAGZ,Call SKEWEP,Call SKEW,Call SKEWXP,Call CTILT
		'
		'
		Dim ZP As Double
		Dim V As Double
		Dim CC As Double
		Dim SIP As Double
		Dim Yd As Double
		Dim Xd As Double
		Dim Zd As Double
		Dim J As Short
		Dim Zr As Double
		
		Dim EPS As Double
		Dim EB As Double
		Dim RI1 As Double
		Dim RD As Double
		Dim G As Double
		Dim H As Double
		Dim ZZ As Double
		Dim IER As Short
		Dim I As Short
		Dim IAW As Short
		
		Dim FYH As Double
		Dim FXH As Double
		Dim FZH As Double
		Dim Ym As Double
		Dim Xm As Double
		Dim ThSave As Double
		
		Dim Ca As Double
		Dim CB As Double
		Dim CG As Double
		Dim SAEI As Double
		Dim SAEU As Double
		Dim SAEZ As Double
		Dim SAEA As Double
		Dim SAEB As Double
		Dim SAEG As Double
		
		Dim AngZ As Double
		Dim AngI As Double
		Dim AngR As Double
		Dim TL As Double
		Dim TM As Double
		Dim TE As Double
		Dim TR As Double
		Dim TQ As Double
		Dim TP As Double
		Dim TA As Double
		Dim TU As Double
		
		Dim D As Double
		Dim B As Double
		Dim CoefInf As Double
		Dim ChY As Double
		Dim ChX As Double
		Dim ChZ As Double
		
		Dim YMU As Double
		Dim XMU As Double
		Dim ZMU As Double
		Dim Ydec As Double
		Dim Xdec As Double
		Dim Zdec As Double
		Dim Ytl As Double
		Dim Xtl As Double
		Dim Ztl As Double
		Dim X4 As Double
		Dim X5 As Double
		Dim X6 As Double
		Dim OPDarea As Double
		
		Dim Ct1 As Double
		Dim Ct2 As Double
		Dim Ct3 As Double
		Dim Ct4 As Double
		Dim Ct5 As Double
		Dim Ct6 As Double
		Dim Cv As Double
		Dim Dd As Double
		
		Dim ObjectPath As String
		
		'
		'
		On Error GoTo L2
		ImageOpdError = 0
		' ThSave is taken before anything can fail so the error handler always has a value to
		' write back; it is taken again just before the defocus change.
		ThSave = DEFINI.Th(DEFINI.Msurf - 1)
		
		'
		EPS = PAIU
		'
		J = CShort(PrinFlag)
		'
		IERRAY(1) = 0
		IERRAY(2) = 0
		'
		FYH = FY
		FXH = FX
		FZH = FZ
		' The aim point is mirrored only when RayInterFace is 0, aplanatic aiming with object NA
		' above 0.1 is off, and Th(0) + EntPupil is negative; every other path keeps Yr, Xr
		' unchanged.
		If RayInterFace <> 0 Then
            Ym = Yr
            Xm = Xr

        Else
			If AplanaticAiming = 1 And ObjNA > 0.1 Then
                Ym = Yr
                Xm = Xr
            Else
				If (DEFINI.Th(0) + EntPupil) < 0 Then
                    Ym = -Yr
                    Xm = -Xr
                Else
                    Ym = Yr
                    Xm = Xr
                End If
			End If
		End If
		Yd = Ym
		Xd = Xm
		
		'       ------<サグ等の計算>-------- Start
		'       ------<Sub Sag の呼び出し>------
		If ASTOP = 0 Then
			Call SAGZ(1, Yd, Xd, Zd, IER)
			' When the sag fails, the message shows only if PrinFlag is nonzero, and the stop is
			' reported on surface 1.
			If IER <> 0 Then
				If J <> 0 Then
					MsgBox("光線が第1面の『サグ値が定義できない座標』に入射しようとしています。", MsgBoxStyle.OkOnly)
				End If
				IERRAY(1) = IER
				IERRAY(2) = 1
				Exit Sub
			End If
		Else
		End If
		'       ------<サグ等の計算>-------- End
		'
		'
		If ASTOP = 0 Then
			'------<軸外物点の場合 start>------
			V = Math.Sqrt((Xd - FXH) ^ 2 + (Yd - FYH) ^ 2 + (DEFINI.Th(0) + Zd - FZH) ^ 2)
			' Negating V when the ray would head toward -Z keeps SIP non-negative and flips EB and
			' CC instead; a purely axial step of -10 gives V = -10 and SIP = +1.
			If DEFINI.Th(0) + Zd - FZH < 0 Then
				V = -V
			End If
			EB = (Xd - FXH) / V
			CC = (Yd - FYH) / V
			SIP = (DEFINI.Th(0) + Zd - FZH) / V
			'------<軸外物点の場合  End >------        
		Else
			'------<Aperture=0の場合の入射レイの方向を決定　start>-----
			'----光線の入射方向が鉛直で高さ0又はNegative Astop----
			'----反射入射、屈折ObjectSideの状況を考慮して----
			Zr = EntPupil
			' With ASTOP nonzero the ray aims at the entrance-pupil plane Z = EntPupil, offset by
			' PlaneYeCt/PlaneXeCt unless incidence is telecentric or RayInterFace is nonzero.
			' SKEWEP then carries it from that plane to surface 1, and its hit replaces Xd, Yd, Zd
			' before IER is checked.
			If IncidentTelecen = 1 Then
            Else
                If RayInterFace = 0 Then
                If System.Math.Abs(DEFINI.Th(0)) < 1.0E+08 Then
                    Yd = Ym + PlaneYeCt
                    Xd = Xm + PlaneXeCt
                    If (DEFINI.Th(0) + EntPupil) < 0 Then
                        Yd = Ym + PlaneYeCt
                        Xd = Xm + PlaneXeCt
                    End If
                Else
                    Yd = Yr + PlaneYeCt
                    Xd = Xr + PlaneXeCt
                End If
                End If
            End If
			V = Math.Sqrt((Xd - FXH) ^ 2 + (Yd - FYH) ^ 2 + (DEFINI.Th(0) + Zr) ^ 2)
			If DEFINI.Th(0) + Zr < 0 Then
				V = -V
			End If
			EB = (Xd - FXH) / V
			CC = (Yd - FYH) / V
			SIP = (DEFINI.Th(0) + Zr) / V
			Call SKEWEP(IW, 1, EB, CC, SIP, Xd, Yd, Zd, Ca, CB, CG, SAEI, SAEU, SAEZ, SAEA, SAEB, SAEG, IER)
			Xd = SAEA
			Yd = SAEB
			Zd = SAEG
            If IER <> 0 Then
                IERRAY(1) = IER
                IERRAY(2) = 1
                Exit Sub
            End If
			'----<Aperture=0の場合の入射レイの方向を決定　End>-----
			'
		End If
		'       -----------
		'
		'
		' --------<<逐次追跡開始>>>------------
		G = Math.Atan(EB / SIP) * 180 / EPS
		' Atan alone covers only ±90 degrees, so for a backward ray (SIP < 0) G and H move by
		' ±180; EB = 0.1 and SIP = -0.995 give about -5.74, then 174.26.
		H = Math.Atan(CC / SIP) * 180 / EPS
		If SIP < 0 Then
			If EB >= 0 Then G = G + 180
			If EB < 0 Then G = G - 180
			If CC >= 0 Then H = H + 180
			If CC < 0 Then H = H - 180
		End If
		
		' Row 0 holds Y, X, Z in columns 1 to 3, the direction angles in 4 and 5, the angle to the
		' axis in 7 and 8, the object height in 9 and the cosines CC, EB, SIP in 10 to 12.
		Ray(0, 1) = FYH
		Ray(0, 2) = FXH
		Ray(0, 3) = FZH
		Ray(0, 4) = H
		Ray(0, 5) = G
		Ray(0, 7) = ArcCos(SIP) * 180 / EPS
		Ray(0, 8) = ArcCos(SIP) * 180 / EPS
		Ray(0, 9) = Math.Sqrt(FYH * FYH + FXH * FXH)
		Ray(0, 10) = CC
		Ray(0, 11) = EB
		Ray(0, 12) = SIP
		
		'-----<Defocus処理>-----
		ThSave = DEFINI.Th(DEFINI.Msurf - 1)
		' Th(Msurf) and DefocusZ are added to the last thickness for the whole trace; each exit
		' after this point writes ThSave back.
		DEFINI.Th(DEFINI.Msurf - 1) = DEFINI.Th(DEFINI.Msurf - 1) + DEFINI.Th(DEFINI.Msurf) + DefocusZ
		'-----<Defocus処理　END>-----
		
		For I = 1 To DEFINI.Msurf
			
			' Results are read back from Xd, Yd, Zd (the hit on surface I), Ca, CB, CG (the normal
			' used for aspheric incidence), SAEI, SAEU, SAEZ (the new cosines) and SAEA, SAEB,
			' SAEG (the start point for the next surface).
			Call SKEW(IW, I, EB, CC, SIP, Xd, Yd, Zd, Ca, CB, CG, SAEI, SAEU, SAEZ, SAEA, SAEB, SAEG, IER)
			
			Ray(I, 1) = Yd
			Ray(I, 2) = Xd
			Ray(I, 3) = Zd
			
			V = Math.Sqrt(Xd * Xd + Yd * Yd)
			
			'------------<<<カラーレンズ用に共通手前追加>>>--------------
			If IAOCHK = 0 Then
			ElseIf CaObOffFlag = 1 Then
			Else
				' Clipping applies only when IAOCHK is nonzero and CaObOffFlag is not 1. A ray
				' above Clap(I) + 1E-8 on a surface with IClap set stops with IER 6, for example V
				' = 5.1 against Clap = 5. A ray inside a positive COBS(I) by more than 1E-8 stops
				' with IER 7.
				If DEFINI.IClap(I) = 0# Then
				ElseIf V <= DEFINI.Clap(I) + 1.0E-08 Then
				Else
					IER = 6
					Exit For
				End If
1000:
				If DEFINI.COBS(I) > 0.0# Then
					If V <= DEFINI.COBS(I) - 1.0E-08 Then
						IER = 7
						Exit For
					End If
				End If
			End If
2000:
			' IER 4 from SKEW ends the trace before any angles are derived for this surface.
			If IER = 4 Then
				Exit For
			End If
			
			G = System.Math.Atan(SAEI / SAEZ) * 180 / EPS
			H = System.Math.Atan(SAEU / SAEZ) * 180 / EPS
			If SAEZ >= 0 Then
			Else
				If SAEI >= 0 Then G = G + 180
				If SAEI < 0 Then G = G - 180
				If SAEU >= 0 Then H = H + 180
				If SAEU < 0 Then H = H - 180
			End If
2050:
			AngZ = ArcCos(SAEZ) * 180.0# / EPS
			'-----<<Coslin値等を求める>>-----
			'-----<<反射第i面の法線の向きは第i-1の光線に関与する法線ベクトル)と反対方向である>>-----
			'-----<<RC(I)の符号を加味して>>-----------
			ZP = (-Xd * EB - Yd * CC) * DEFINI.cv(I) + (1 - Zd * DEFINI.cv(I)) * SIP
			
			' ZZ uses the spherical normal (-x·cv, -y·cv, 1 - z·cv) by default. Only off axis (r²
			' ≥ 1E-8) on a surface with a conic or one of the first four aspheric coefficients is
			' SKEW's normal Ca, CB, CG normalized and used instead; a zero-length normal stops
			' with IER 4.
			RI1 = Xd * Xd + Yd * Yd
			If RI1 < 1.0E-08 Then
			Else
				If DEFINI.Conic(I) = 0.0# And DEFINI.ASPV(I, 1) = 0.0# And DEFINI.ASPV(I, 2) = 0.0# And DEFINI.ASPV(I, 3) = 0.0# And DEFINI.ASPV(I, 4) = 0.0# Then
				Else
					RD = Ca * Ca + CB * CB + CG * CG
					If RD <= 0.0# Then
						IER = 4
						Exit For
					End If
					
					ZP = (EB * Ca + CC * CB + SIP * CG) / System.Math.Sqrt(Ca * Ca + CB * CB + CG * CG)
				End If
			End If
2055:
			' Rounding can push a cosine just past ±1, so it is clamped before ArcCos; the same
			' clamp guards AngI and AngR below.
			If ZP > 1.0# Then
				ZP = 1.0#
			End If
			If ZP < -1.0# Then
				ZP = -1.0#
			End If
			
			ZZ = ArcCos(ZP) * 180.0# / EPS
			
			'-----<<反射第i面の法線の向きは（第i-1の光線に関与する法線ベクトル)と反対方向である>>-----
			'-----<<RC(I)の符号を加味して>>-----------
			If I > 0 And IER = 0 Then
				' AngI repeats the incidence angle, but for a conic or IASPV surface the normal
				' comes from the analytic slope rather than from Ca, CB, CG; this block runs only
				' while IER is still 0.
				ZP = -EB * Xd * DEFINI.cv(I) - CC * Yd * DEFINI.cv(I) - SIP * (Zd * DEFINI.cv(I) - 1)
				If DEFINI.Conic(I) = 0.0# And DEFINI.IASPV(I) = 0 Then
				Else
					'-------------<<アスフェリックの場合>>-------------
					RI1 = Xd * Xd + Yd * Yd
					' TL and TM are the x and y slopes of a sag built from the conic term cv·r²/(1
					' + sqrt(1 - (1 + Conic)·cv²·r²)) plus ASPV(I,1..4) times r^4, r^6, r^8 and
					' r^10, with r² = RI1. The r^4 term, for example, adds 2·x·2·A1·r² =
					' 4·A1·x·r².
					TL = 1.0# - DEFINI.cv(I) * DEFINI.cv(I) * (DEFINI.Conic(I) + 1.0#) * RI1
					TL = System.Math.Sqrt(TL)
					TL = DEFINI.cv(I) * Xd / TL
					' ---<アスフェリック可変>---(1)
					TL = TL + (2 * Xd * (2 * DEFINI.ASPV(I, 1) * RI1))
					' ---<アスフェリック可変>---(2)
					TL = TL + (2 * Xd * (3 * DEFINI.ASPV(I, 2) * RI1 ^ 2))
					' ---<アスフェリック可変>---(3)
					TL = TL + (2 * Xd * (4 * DEFINI.ASPV(I, 3) * RI1 ^ 3))
					' ---<アスフェリック可変>---(4)
					TL = TL + (2 * Xd * (5 * DEFINI.ASPV(I, 4) * RI1 ^ 4))
					
					TM = 1.0# - DEFINI.cv(I) * DEFINI.cv(I) * (DEFINI.Conic(I) + 1.0#) * (Xd * Xd + Yd * Yd)
					TM = System.Math.Sqrt(TM)
					TM = DEFINI.cv(I) * Yd / TM
					' ---<アスフェリック可変>---(1)
					TM = TM + (2 * Yd * (2 * DEFINI.ASPV(I, 1) * RI1))
					' ---<アスフェリック可変>---(2)
					TM = TM + (2 * Yd * (3 * DEFINI.ASPV(I, 2) * RI1 ^ 2))
					' ---<アスフェリック可変>---(3)
					TM = TM + (2 * Yd * (4 * DEFINI.ASPV(I, 3) * RI1 ^ 3))
					' ---<アスフェリック可変>---(4)
					TM = TM + (2 * Yd * (5 * DEFINI.ASPV(I, 4) * RI1 ^ 4))
					
					' The unit normal is (-TL, -TM, 1)/TE, so ZP becomes the cosine between the
					' incoming ray and that normal.
					TE = System.Math.Sqrt(TL * TL + TM * TM + 1)
                    TR = -TL / TE
					TQ = -TM / TE
					TP = +1.0# / TE
					ZP = EB * TR + CC * TQ + SIP * TP
					
				End If
				If ZP > 1.0# Then
					ZP = 1.0#
				End If
				If ZP < -1.0# Then
					ZP = -1.0#
				End If
				
				AngI = ArcCos(ZP) * 180.0# / EPS
				
				' TA is the product of the signs of both indices and of ZP; it fixes the sign of
				' the refracted cosine, so a sign change in Rn between media flips the direction.
				TA = (DEFINI.Rn(I - 1, 1) / System.Math.Abs(DEFINI.Rn(I - 1, 1))) * DEFINI.Rn(I, 1) / System.Math.Abs(DEFINI.Rn(I, 1)) * ZP / System.Math.Abs(ZP)
				
				'------<<光線の通過する物質の屈折率は初期出射方向を基準に決める>>------
				
				TU = 1 - ((DEFINI.Rn(I - 1, 1) * DEFINI.Rn(I - 1, 1)) / (DEFINI.Rn(I, 1) * DEFINI.Rn(I, 1))) * (1 - (ZP * ZP))
				
                ' TU is cos² of the refraction angle from Snell's law, and a negative value means
                ' total internal reflection. Going from n 1.5 to 1.0 at 60 degrees gives 1 -
                ' 2.25·0.75 = -0.6875, which stops with IER 4.
                If TU < 0.0# Then IER = 4 : Exit For
                TU = System.Math.Sqrt(TU)
				ZP = TA * TU
				
				If ZP > 1.0# Then
					ZP = 1.0#
				End If
				If ZP < -1.0# Then
					ZP = -1.0#
				End If
				
				AngR = ArcCos(ZP) * 180.0# / EPS
				
			End If
			Ray(I, 4) = H
			Ray(I, 5) = G
			Ray(I, 6) = 0
			Ray(I, 7) = ZZ
			
			Ray(I, 8) = V
			Ray(I, 9) = AngZ
			Ray(I, 10) = SAEU
			Ray(I, 11) = SAEI
			Ray(I, 12) = SAEZ
			Ray(I, 13) = AngI
			
			Ray(I, 14) = AngR
			If I = DEFINI.Msurf Then
				Exit For
			End If
			
			' The next row is filled with the transferred point before IER is checked, so if the
			' trace stops here that row keeps where the ray was heading; otherwise the next SKEW
			' pass overwrites it.
			Ray(I + 1, 1) = SAEB
			Ray(I + 1, 2) = SAEA
			Ray(I + 1, 3) = SAEG + DEFINI.Th(I + 1)
			If IER <> 0 Then Exit For
			
			Xd = SAEA
			Yd = SAEB
			Zd = SAEG
			EB = SAEI
			CC = SAEU
			SIP = SAEZ
		Next I
9000:
		'------<<<計算終了 最終面カウン処理>>>------
		IAW = I
		
        ' IAW is the surface where tracing ended, which is Msurf when every surface passes because
        ' the loop leaves through Exit For there; IER 1 counts one surface further.
        If IER = 1 Then IAW = I + 1

        '------<<<任意面での計算終了 最終面カウン処理 END>>>------
        IERRAY(1) = IER
        IERRAY(2) = IAW

        D = DEFINI.Th(0)

        ' B is the straight distance from the object point to the vertex of surface 1 at Z =
        ' Th(0).
        B = Math.Sqrt(FY * FY + FX * FX + (D - FZ) * (D - FZ))

        ' For an object at infinity the first segment starts from a reference point rather than
        ' the object. The line with slope CoefYa through the surface-1 hit, with its sag CoefInf,
        ' gets intercept CoefYb, and ChY, ChX is the foot of the perpendicular from the origin;
        ' slope 1 and intercept 2 give ChY = -1, ChX = 1.
        If System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08 Then

            Yd = Ray(1, 1)
            Xd = Ray(1, 2)
            Call SAGZ(1, Yd, Xd, CoefInf, IER)
            CoefYb = Yd - CoefYa * CoefInf
            CoefXb = Xd - CoefXa * CoefInf
            If CoefYa <> 0.0# Then   '１面は一定値である。、
                TA = -(1 / CoefYa)                'Ychに直交する線の傾き
                ChY = (-CoefYb) / (CoefYa - TA)     'Ychに直交する線とPlaneChTiltSecY=0との交点Y座標
                ChX = (CoefYa * ChY + CoefYb)     'Ychに直交する線とPlaneChTiltSecY=0との交点X座標
            Else
                ChY = 0.0#
                ChX = (CoefYa * ChY + CoefYb)
            End If
            If CoefXa <> 0.0# Then
                ChZ = (CoefXa * ChY + CoefXb)
            Else
                ChZ = (CoefXa * ChY + CoefXb)
            End If
        End If

		
		'------<<<Display Total No of Image Surface>>>------
		
        IAW = IAW - 1

        ' Each segment is the distance from the point on surface I (less DEC(I + 1), or shifted by
        ' CTILT when surface I + 1 is tilted) to the point on surface I + 1, times |Rn(I, IW)|.
        OPLttl = 0.0#

		'------<ITILT=1 Tilt Compensation>------
		For I = 0 To IAW
			Yd = Ray(I, 2)
			Xd = Ray(I, 1)
			Zd = Ray(I, 3) - DEFINI.Th(I)
			Ytl = Yd
			Xtl = Xd
			Ztl = Zd
			If DEFINI.ITILT(I + 1) = 0 Then
				Ytl = Yd - DEFINI.DEC(I + 1, 2)
				Xtl = Xd - DEFINI.DEC(I + 1, 1)
			End If
            If DEFINI.ITILT(I + 1) <> 0 Then Call CTILT(I + 1, YMU, XMU, ZMU, Yd, Xd, Zd, Ydec, Xdec, Zdec, Ytl, Xtl, Ztl)
            ' For a finite object the first segment is signed by its Z direction and has B
            ' removed, so it counts only the path beyond the object-to-vertex distance.
            If I = 0 And System.Math.Abs(DEFINI.Th(0)) < 1.0E+08 Then
				X6 = Ray(I + 1, 3) - Ztl
				D = ((Ray(I + 1, 2) - Ytl) ^ 2 + (Ray(I + 1, 1) - Xtl) ^ 2) + (X6 ^ 2)
				D = System.Math.Sqrt(D) * System.Math.Abs(DEFINI.Rn(I, IW))
				If X6 < 0 Then D = -D
				Ray(I, 6) = D - B
				If (DEFINI.Th(0)) < 0 Then
					D = -Ray(I, 6)
				End If
			ElseIf I = 0 And System.Math.Abs(DEFINI.Th(0)) >= 1.0E+08 Then
				' For an infinite object the first segment starts from ChX, ChY, ChZ; with CoefYa
				' = 0 only the Z difference counts.
				X6 = Ray(I + 1, 3) - ChY
				If CoefYa = 0 Then
					D = X6 ^ 2
				Else
					D = ((Ray(I + 1, 2) - ChZ) ^ 2 + (Ray(I + 1, 1) - ChX) ^ 2) + (X6 ^ 2)
				End If
				D = System.Math.Sqrt(D) * System.Math.Abs(DEFINI.Rn(I, IW))
				If X6 < 0 Then D = -D
				Ray(I, 6) = D
				If (DEFINI.Th(0)) < 0 Then
					D = -D
				End If
			Else
				' Later segments are negated when the Z step and the sign of Rn(I, IW) disagree,
				' such as a backward step (X6 < 0) in a medium of positive index.
				X6 = Ray(I + 1, 3) - Ztl
				D = (((Ray(I + 1, 2) - Ytl) ^ 2 + (Ray(I + 1, 1) - Xtl) ^ 2) + (X6 ^ 2))
				D = System.Math.Sqrt(D) * System.Math.Abs(DEFINI.Rn(I, IW))
				If I < DEFINI.Msurf - 1 Then
					If X6 < 0 And DEFINI.Rn(I, IW) > 0 Then D = -D
					If X6 > 0 And DEFINI.Rn(I, IW) < 0 Then D = -D
				End If
				If I = DEFINI.Msurf - 1 Then
					If X6 < 0 And DEFINI.Rn(I, IW) > 0 Then D = -D
					If X6 > 0 And DEFINI.Rn(I, IW) < 0 Then D = -D
				End If
				Ray(I, 6) = D
			End If
			OPLttl = OPLttl + Ray(I, 6)
		Next I
		' With IER 1 or 2 the table's last segment is set to 0; the image row always gets 0 path
		' and the exit axis angle from SAEZ.
		If IERRAY(1) >= 1 And IERRAY(1) <= 2 Then Ray(IAW, 6) = 0
		Ray(DEFINI.Msurf, 6) = 0.0#
		Ray(DEFINI.Msurf, 7) = ArcCos(SAEZ) * 180.0# / EPS
		
        ' MemoSave = 1 copies rows 0 to Msurf, and DataMemory columns 7, 8 and 9 take AngI, AngR
        ' and the hit height from Ray columns 13, 14 and 8. The total OPLttl goes into the image
        ' row either way.
        If MemoSave = 1 Then

            For J = 0 To DEFINI.Msurf
                DEFINI.DataMemory(J, 0) = Ray(J, 0)
                DEFINI.DataMemory(J, 1) = Ray(J, 1)
                DEFINI.DataMemory(J, 2) = Ray(J, 2)
                DEFINI.DataMemory(J, 3) = Ray(J, 3)
                DEFINI.DataMemory(J, 4) = Ray(J, 4)
                DEFINI.DataMemory(J, 5) = Ray(J, 5)
                DEFINI.DataMemory(J, 6) = Ray(J, 6)

                DEFINI.DataMemory(J, 7) = Ray(J, 13)
                DEFINI.DataMemory(J, 8) = Ray(J, 14)
                DEFINI.DataMemory(J, 9) = Ray(J, 8)

                DEFINI.DataMemory(J, 10) = Ray(J, 10)
                DEFINI.DataMemory(J, 11) = Ray(J, 11)
                DEFINI.DataMemory(J, 12) = Ray(J, 12)
            Next J
        End If
		DEFINI.DataMemory(DEFINI.Msurf, 6) = OPLttl
		' A nonzero TADexist ends the call here, after restoring the thickness, and skips the
		' chief-ray and OPD step.
		If DEFINI.TADexist <> 0.0# Then
			DEFINI.Th(DEFINI.Msurf - 1) = ThSave
			Exit Sub
		End If
		'-----<<<Adjust PupilDist Through Aperture Para Axial Ray>>>-----
        If RayInterFace = 1 Then
            '-----<球面像高計算の為需要></球面像の位置を算出する ObjectSideの場合整形不要>-----
            ChiefYa = System.Math.Tan(Ray((DEFINI.Msurf - 1), 4) * EPS / 180.0#)
            ' In chief-ray mode the code keeps the image height and a sphere radius chosen by
            ' IRefSphereImgPos (0: SphereEX, 1: SphereLX, otherwise SphereFX). OPLchief adds that
            ' radius to the total path, and OPDval is 0 by definition.
            ChiefYb = Ray(DEFINI.Msurf, 1)
            SphereImY = Ray(DEFINI.Msurf, 1)

            If IRefSphereImgPos = 0 Then
                SphereImR = SphereEX
            ElseIf IRefSphereImgPos = 1 Then
                SphereImR = SphereLX
            Else
                SphereImR = SphereFX
            End If

            If IRefSphereImgPos = 0 Then
                OPLchief = OPLttl + SphereEX
            ElseIf IRefSphereImgPos = 1 Then
                OPLchief = OPLttl + SphereLX
            Else
                OPLchief = OPLttl + SphereFX
            End If
            OPDval = 0.0#
        End If
        If RayInterFace <> 1 Then
            Ct1 = Ray(DEFINI.Msurf, 1) - ChiefYb
            Ct2 = Ray(DEFINI.Msurf, 2)
            Ct3 = Ray(DEFINI.Msurf, 3)
            Ct4 = Ray(DEFINI.Msurf - 1, 10)
            Ct5 = Ray(DEFINI.Msurf - 1, 11)
            Ct6 = Ray(DEFINI.Msurf - 1, 12)
            ' The ray then runs through a temporary three-surface system with all indices 1. It
            ' has a flat surface at the last real hit, a flat one at distance R, and a surface of
            ' curvature -1/R returning by -R, which is the reference sphere; R = 0 leaves it flat.
            DEFINI.CvTemp(0) = 0.0#
            Cv = Ray(DEFINI.Msurf - 1, 1)
            G = Ray(DEFINI.Msurf - 1, 2)
            Call SAGZ(DEFINI.Msurf - 1, Cv, G, Dd, IER)
            DEFINI.ThTemp(0) = DEFINI.Th(DEFINI.Msurf - 1) - Dd
            DEFINI.CvTemp(1) = 0.0#
            DEFINI.CvTemp(2) = 0.0#
            If IRefSphereImgPos = 0 Then
                DEFINI.ThTemp(1) = SphereEX
                If SphereEX <> 0.0# Then DEFINI.CvTemp(2) = (-1 / SphereEX)
                DEFINI.ThTemp(2) = (-SphereEX)
            ElseIf IRefSphereImgPos = 1 Then
                DEFINI.ThTemp(1) = SphereLX
                If SphereLX <> 0.0# Then DEFINI.CvTemp(2) = (-1 / SphereLX)
                DEFINI.ThTemp(2) = (-SphereLX)
            Else
                DEFINI.ThTemp(1) = SphereFX
                If SphereFX <> 0.0# Then DEFINI.CvTemp(2) = (-1 / SphereFX)
                DEFINI.ThTemp(2) = (-SphereFX)
            End If

            For J = 1 To 5
                DEFINI.RnTemp(0, J) = +1.0#
                DEFINI.RnTemp(1, J) = +1.0#
                DEFINI.RnTemp(2, J) = +1.0#
            Next J
            I = 1
            ' SKEWXP starts from the last real hit, taken relative to the chief ray's image height
            ' (minus ChiefYb), with the last segment's cosines passed X before Y. A failure sets
            ' ImageOpdError 90.
            Call SKEWXP(IW, I, Ct5, Ct4, Ct6, Ct2, Ct1, Ct3, Ca, CB, CG, SAEI, SAEU, SAEZ, SAEA, SAEB, SAEG, IER)
            If IER <> 0 Then
                ImageOpdError = 90
                DEFINI.Th(DEFINI.Msurf - 1) = ThSave
                Exit Sub
            End If

            SAEB = SAEB + ChiefYb
            ' ThTemp(1) equals the chosen radius R, so both branches add |R| to Z: R = -20 and R =
            ' 20 each give SAEG + 20.
            If DEFINI.ThTemp(1) < 0 Then
                '-----<<指定Image Surf位置とPj=0のImg面との関係で影響する>>------
                SAEG = SAEG - SphereImR
            Else
                SAEG = SAEG + SphereImR
            End If

            X5 = Ray((DEFINI.Msurf - 1), 1)
            X6 = Ray((DEFINI.Msurf - 1), 2)
            ' X5, X6, X4 is the last real hit with its Z measured from the image-side thickness,
            ' and OPDarea becomes its signed distance to the point found on the reference sphere.
            Call SAGZ(DEFINI.Msurf - 1, X5, X6, X4, IER)
            X4 = -DEFINI.Th(DEFINI.Msurf - 1) + X4     'X-ImageSurf Coordinate Ykara Chief Ray

            '--------------<<光線追跡における状態量の表現>>-------
            '---(1)各面では光線追跡の方向に従って第i -1面のImageSideを第i面のObjectSideとする.

            '---(2)Arbitoary Rayの出射方向を基準に画質を判定するPrjectionApertureのサグ値を求める。
            '---(3)X軸垂線とArbitoary RayがImage SurfaceのObjectSide交点落ちる座標を求め、Chief Ray値との差を基準とする
            '    (Arbit値-Chief Rayとして表現する。)

            OPDarea = (SAEB - X5) ^ 2 + (SAEA - X6) ^ 2 + (SAEG - X4) ^ 2
            OPDarea = System.Math.Sqrt(OPDarea)

            X6 = SAEG - X4

            If X6 < 0.0# Then OPDarea = -OPDarea

            ' OPLarbit replaces the last segment, which ran to the image plane, with the segment
            ' to the reference sphere. An on-axis aim point is forced equal to OPLchief, so its
            ' OPD is exactly 0, and OPDval is the chief path minus this one.
            OPLarbit = OPLttl - Ray((DEFINI.Msurf - 1), 6) + OPDarea
            If Yr = 0.0# And Xr = 0.0# Then
                OPLarbit = OPLchief
            End If
            OPDval = -(OPLarbit - OPLchief)
        End If
        
        DEFINI.Th(DEFINI.Msurf - 1) = ThSave
        
        Exit Sub
L2: 
        '------<<<<ErrorHandler追加  16.10.1998>>>-----
		
        DEFINI.Th(DEFINI.Msurf - 1) = ThSave
        
        ' Any runtime error lands here: the thickness is restored, file number 9 is closed, and
        ' the message names error 76 (path not found) or reports an unexpected error.
        FileClose(9)
		If Err.Number = 76 Then MsgBox("パスが見つかりません。" & vbCrLf & ObjectPath, MsgBoxStyle.OkOnly, DEFINI.AppName) Else MsgBox("予期しないエラーが発生しました--PspreadF", MsgBoxStyle.OkOnly, DEFINI.AppName)
    End Sub
	
End Module
