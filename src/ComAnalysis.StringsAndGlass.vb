' Shared analysis helpers: string utilities, a glass catalog listing, setup for the lens drawing
' window, and a chief-ray trace call. nextString keeps its position in the module-level s_pointer
' between calls, so the caller sets that before the first token; NextString0 uses no shared state.
' GlassOut picks a maker's catalog arrays, sizes the picture box from measured text, gets the
' table text from GlassClip and draws it in one DrawString call. CreateDrawLens and NormalTrace
' set module-level ranges and flags, then hand off to LensDrawG and TSKEW.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
Partial Module ComAnalysis
	' 共通サブモジュール（解析）

'==========================================
' 備考 Analysis PART(共通） 最終変更日 2008.05.24
' 変数、構造体、定数宣言
'==========================================

'ガラス市販品
	
' 円周率

' 光線追跡時のメッセージ制御

'  図面描画用
	
'   ガラス市販品

	Sub  RemainingString( ByRef Instring As String,  ByRef OutString As String)
		
		' Returns in OutString the text after the last backslash. The scan starts at the
		' second-to-last character, so a trailing backslash is never the one taken. With no
		' backslash JJ stops at 0 and the whole string comes back; an empty string gives an empty
		' result.
		Dim JJ, i As Short
		
		' 最後の円マークの後の文字列を取り出し
		JJ = Len(Instring) - 1
        i = 0
        While JJ > 0 AndAlso Mid(Instring, JJ, 1) <> "\"
            JJ = JJ - 1
            i = i + 1
        End While
		
		' Mid positions are 1-based but Substring is 0-based, so starting at JJ skips the
		' backslash itself: for C:\a\b.txt the scan stops at JJ = 5 and the result is b.txt.
		OutString = Instring.Substring(Math.Max(JJ, 0))
		
	End Sub
	
	''' <summary>
	''' Resets scale and offsets and sets the surface range from 1 to Msurf - 1. It restores
	''' LenBeforeU from LenBeforeUsaved, then reopens LensDrawG and gives focus back to MIVIRO.Lens.
	''' </summary>
	Sub  CreateDrawLens()

'==========================================
' 備考 Analysis PART(共通） 最終変更日 2008.05.24
'
'  系統DrawDrawG.frmからコールされるモジュール-A
'==========================================
' 系統DrawDrawGを表示する
' 概要パラメータ作成

    DrawScaleFactor = 1#
    as_xzero_move = 0#
    as_yzero_move = 0#

	LenSca = 0
	LenScaX = 0
	LenScaY = 0
	
	LenStaSurf = 1
	LenEndSurf = Msurf - 1
	LenBeforeU = LenBeforeUsaved
	LenAfterU = 0
	
	' The range starts at surface 2 when Th(0) + Th(1) is within 0.00001 of zero and Rn(1, 1) is
	' within 0.00001 of 1.
	If Math.Abs(Th(0) + Th(1)) < 0.00001 And LenStaSurf = 1 And Math.Abs(Rn(1, 1) - 1) < 0.00001 Then
		LenStaSurf = 2
	Else
		If LenStaSurf >= 2 Then LenStaSurf = LenStaSurf - 1
	End If
	
	LenEPplot = 0
	LenDummyPlot = 0
	
	LensDrawG.Close()
	LensDrawG.Show()
	' As an owned form, LensDrawG stays in front of MIVIRO and is minimized and closed with it.
	MIVIRO.AddOwnedForm(LensDrawG)
	LensDrawG.Focus()
	MIVIRO.Lens.Focus()
	
End Sub
	
	''' <summary>
	''' Copies one character at a time, writing one space per tab, so the output keeps the input's
	''' length; the Short counter limits input to 32767 characters.
	''' </summary>
	Sub  TabToBlank( ByRef Instring As Object,  ByRef OutString As Object)
		
		Dim K As Short
		Dim Kmoji As String
		
		OutString = ""
		
		For K = 1 To Len(Instring)
			Kmoji = Mid(Instring, K, 1)
			If Kmoji = Chr(9) Then
				OutString = OutString & " " ' 終端文字までをコピーする
			Else
				OutString = OutString & Kmoji ' 終端文字までをコピーする
			End If
			
		Next K
		
	End Sub
	
	''' <summary>
	''' Builds a fixed-width text table in Moji, one CRLF-ended row per glass for indexes 1 to
	''' NbrGlass. With NbrGlass of zero or less it resets the cursor and leaves Moji empty;
	''' otherwise the wait cursor stays set for the caller to reset.
	''' </summary>
	Sub  GlassClip( ByRef MfgName() As String,  ByRef MfgIndex(,) As Double,  ByRef NbrGlass As Short,  ByRef Moji As String,  ByRef WindowOutFlag As Integer,  ByRef dORe As String)
		
'==========================================
' 備考 Analysis PART(共通） 最終変更日 2008.05.24
'
' ガラスIndexを定義する
'==========================================
		Dim Mm, Moji1 As String
		Dim II, J, K As Short
		Dim Adata As Double
		
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		Moji = ""
		If NbrGlass <= 0 Then
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		
		Moji = Moji & "  No.  "
		
		Moji = Moji & "  Glass Name   "
		
		Moji = Moji & "   Nd          Vd "
		
		Moji = Moji & "   Ne          Ve "

		Moji = Moji & "   NF        NC     "

		Moji = Moji & "   NF'       NC'       Ng    "
		
		Moji = Moji & Chr(13) & Chr(10)
		
		For J = 1 To NbrGlass
			' The @ format right-aligns the number into five characters; LSet then pads or cuts
			' the name to 15.
			Mm = VB6.Format(J, "####0")
			Mm = VB6.Format(Mm, "@@@@@")
			Moji = Moji & Mm & "  "
			Mm = LSet(MfgName(J), 15)
			Moji = Moji & Mm
			Adata = MfgIndex(J, 1)
			' Following the header order, MfgIndex columns 1, 2 and 3 feed the d-line figures and
			' 5, 6 and 7 the e-line ones; column 4 is printed last, under Ng.
			Mm = RSet(Adata.ToString("0.000000"), 10)
			Moji = Moji & Mm
			
			' Abbe number (n - 1) / (NF - NC): 1.5168, 1.52238 and 1.51432 give 0.5168 / 0.00806 =
			' 64.12. Equal NF and NC divide a Double by zero, which prints a non-finite value
			' rather than raising an error.
			Adata = (MfgIndex(J, 1) - 1) / (MfgIndex(J, 2) - MfgIndex(J, 3))
			Mm = RSet(Adata.ToString("0.00"), 8)
			Moji = Moji & Mm
			
			Adata = MfgIndex(J, 5)
			Mm = RSet(Adata.ToString("0.000000"), 10)
			Moji = Moji & Mm
			
			Adata = (MfgIndex(J, 5) - 1) / (MfgIndex(J, 6) - MfgIndex(J, 7))
			Mm = RSet(Adata.ToString("0.00"), 8)
			Moji = Moji & Mm
			
			Adata = MfgIndex(J, 2)
			Mm = RSet(Adata.ToString("0.000000"), 10)
			Moji = Moji & Mm
			
			Adata = MfgIndex(J, 3)
			Mm = RSet(Adata.ToString("0.000000"), 10)
			Moji = Moji & Mm
			
			Adata = MfgIndex(J, 6)
			Mm = RSet(Adata.ToString("0.000000"), 10)
			Moji = Moji & Mm
			
			
			Adata = MfgIndex(J, 7)
			Mm = RSet(Adata.ToString("0.000000"), 10)
			Moji = Moji & Mm
			
			Adata = MfgIndex(J, 4)
			Mm = RSet(Adata.ToString("0.000000"), 10)
			Moji = Moji & Mm & Chr(13) & Chr(10)
		Next J
		
	End Sub
	
	''' <summary>
	''' Any run-time error after the On Error line jumps to L10, which restores the cursor, frees
	''' the font and brush and shows a message in the current language.
	''' </summary>
	Sub  GlassOut( ByRef Mfg As String)
		'----------------------------
		'Output glass data to screen
		'----------------------------
		Dim Moji As String
        Dim MfgNumber As Short
        Dim XSTART, YSTART, WP, HP As Single
		Dim Dataa, DataH As Double
		Dim DataW As Single
        Dim d As System.Drawing.Graphics
        Dim F As System.Drawing.Font
        Dim BR As System.Drawing.SolidBrush
        Dim size As New SizeF

        d = AutoRedraw(Catalog.DrawP)
        F = New System.Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        BR = New System.Drawing.SolidBrush(Color.Black)

        d.Clear(Color.White)

        On Error GoTo L10

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Thirty-character ruler used only to measure one text line before GlassClip replaces it.
        ' An unknown maker name leaves MfgNumber at 0 and skips GlassClip, so the ruler itself is
        ' drawn.
        Moji = "123456789012345678901234567890"

        If Mfg = "Hoya" Then
            F.Dispose()
            ' Hoya's table is drawn in 8-point text instead of 10.
            F = New System.Drawing.Font("ＭＳ 明朝", 8, FontStyle.Regular)
        End If

        WP = d.MeasureString(Moji, F).Width
        HP = d.MeasureString(Moji, F).Height

        Select Case Mfg
            Case "Schott"
                MfgNumber = NbrSchott
            Case "Ohara"
                MfgNumber = NbrOhara
            Case "Hoya"
                MfgNumber = NbrHoya
            Case "Sumita"
                MfgNumber = NbrSumita
            Case "Hikari"
                MfgNumber = NbrHikari
        End Select
        '
        Dataa = HP   '  Y┒のピクセル数(単位－pix)
        ' Height for MfgNumber lines of text; the picture box only grows here, never shrinks.
        DataH = Dataa * (MfgNumber)
        If DataH >= Catalog.DrawP.Height Then Catalog.DrawP.Height = DataH

        ' Width is five ruler widths plus 20 percent: a 200-pixel ruler gives 1200 pixels.
        DataW = WP * 5 * 1.2
        If DataW >= Catalog.DrawP.Width Then Catalog.DrawP.Width = DataW

        Select Case Mfg
            Case "Schott"
                GlassClip(SchottName, SchottIndex, NbrSchott, Moji, 1, "d")
            Case "Ohara"
                GlassClip(OharaName, OharaIndex, NbrOhara, Moji, 1, "d")
            Case "Hoya"
                GlassClip(HoyaName, HoyaIndex, NbrHoya, Moji, 1, "d")
            Case "Sumita"
                GlassClip(SumitaName, SumitaIndex, NbrSumita, Moji, 1, "d")
            Case "Hikari"
                GlassClip(HikariName, HikariIndex, NbrHikari, Moji, 1, "d")
        End Select

        XSTART = 0
        YSTART = HP * 0.5  '　XSTART, YSTARTはDrawString関数が原点 
        d.DrawString(Moji, F, Brushes.Black, XSTART, YSTART)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        F.Dispose()
        BR.Dispose()
        Exit Sub

L10:    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        F.Dispose()
        BR.Dispose()
		If Language = "ENG" Then
            MsgBox("Unexepected Error -- GlassOut", MsgBoxStyle.OkOnly, AppName)
		Else
            MsgBox("予期しないエラーが発生しました--GlassOut", MsgBoxStyle.OkOnly, AppName)
		End If
	End Sub
	
	''' <summary>
	''' Returns the next token separated by spaces or tabs, using s_pointer as the cursor. The
	''' pointer advances before reading, so a start value of 0 begins at the first character. It is
	''' left on the delimiter after the token for the next call.
	''' </summary>
	Sub  nextString( ByRef Instring As Object,  ByRef OutString As Object)
		
'==========================================
' 備考 Analysis PART(共通） 最終変更日 2008.05.24
'
'サブプログラム（文字列処理）
'==========================================
		
		Dim FFF, i As Short
		
		s_pointer = s_pointer + 1
		
		Do While (Mid(Instring, s_pointer, 1) = " " Or Mid(Instring, s_pointer, 1) = Chr(9)) And s_pointer <= Len(Instring) ' タブは eF.asを読み考慮
			s_pointer = s_pointer + 1
		Loop 
		
		FFF = s_pointer ' 文字列の先頭点
		Do While (Mid(Instring, s_pointer, 1) <> " " And Mid(Instring, s_pointer, 1) <> Chr(9)) And s_pointer <= Len(Instring)
			i = i + 1
			s_pointer = s_pointer + 1
		Loop 
		' For "ab  cd" starting at 0, the first call stops at 3 and gives ab; the next skips to 5,
		' runs past the end to 7 and gives cd. Past the last token the length is 0 and OutString
		' is empty.
		i = s_pointer - 1 - FFF + 1
		OutString = Mid(Instring, FFF, i)
		
	End Sub
	''' <summary>
	''' Splits off the first word after leading spaces; only spaces separate, not tabs. A space must
	''' follow that word, since InStr returning 0 makes Starpoint -1 and Left rejects a negative
	''' length.
	''' </summary>
	Public Sub NextString0(ByRef Instring As Object, ByRef tempOut As Object, ByRef RemainString As Object)

		Dim sp, Len1, Len2, Starpoint As Short
		Dim s1 As String

        s1 = CStr(Instring)  ' レイアウト情報（文字列）をコピー

		s1 = LTrim(s1)
		Len1 = Len(s1)
        Starpoint = InStr(1, s1, " ", CompareMethod.Text) - 1
		tempOut = Left(s1, Starpoint) ' 先頭文字をコピー

        ' The remainder begins with the separating space: "AB CD" gives AB and " CD".
        RemainString = Mid(s1, Starpoint + 1, Len1 - Starpoint)   ' 残りの文字列をコピー

	End Sub
	
	''' <summary>
	''' Clears RayInterFace, sets TFSSFS and OPDcalFlag, then runs one TSKEW trace with AXN 1 and
	''' RayDir 1 from the given start point toward Y1, X1 for NW.
	''' </summary>
	Sub  NormalTrace( ByRef Y0 As Object,  ByRef X0 As Object,  ByRef Z0 As Object,  ByRef NW As Object,  ByRef Y1 As Object,  ByRef X1 As Object,  ByRef PrintFlag As Object)
		
		'-----------
' ノーマル系光線追跡の制御
' 入力：瞳の位置、面間隔、物体距離、波長、メッセージ
'-----------
		Dim AXN, RayInterFaceMask, KK, IER1, IER2 As Short
		Dim U1, Za, Y, X, RayDir As Double
		Const PIU As Double = 3.14159265358979
		
		' 必要なデータを探索
		
		AXN = 1
		
		' チェックフラグをセットする
		RayInterFace = 0
		
		TFSSFS = 0 ' 0:物体  1:像空間までの光路長計算をしない
		'0=OPD計算を行い位相収差グラフを描く
		'1=OPD計算を行い位相収差グラフを描く。通常画面には波面収差を表示


        RayInterFaceMask = 0 ' RayInterFace に cc 上げる数字
		
		OPDcalFlag = 1 ' 通常の場合
		
		KK = PrintFlag
		
		Y = Y0 : X = X0 : Za = Z0
		
		If ASTOP = 0 Then ' フラットな場合
			AXN = 1
			RayDir = 1
            TSKEW(CShort(NW), AXN, Y, X, Za, CDbl(Y1), CDbl(X1), RayDir, KK)
			
			'   TSKEWの返り値
			IER1 = IERRAY(1)
			IER2 = IERRAY(2)
			
			
			' TSKEW reports through IERRAY. A nonzero IERRAY(1) shows the message and ends the
			' routine only when PrintFlag is nonzero.
			If KK <> 0 And IER1 <> 0 Then
				If Language = "ENG" Then
					'  ErrorHandler
                    MsgBox("Not found the chief ray.", 0, AppName)
				Else
                    MsgBox("指定された位置に入射する主光線は定義できません", 0, AppName)
				End If
				Exit Sub
			End If
			
		End If
		
		' Makes the same call as the ASTOP = 0 branch, so both cases trace alike.
		If ASTOP <> 0 Then
			AXN = 1
			RayDir = 1
            TSKEW(CShort(NW), AXN, Y, X, Za, CDbl(Y1), CDbl(X1), RayDir, KK)
			
			
			'   TSKEWの返り値
			IER1 = IERRAY(1)
			IER2 = IERRAY(2)
			
			
			If KK <> 0 And IER1 <> 0 Then
				If Language = "ENG" Then
					'  ErrorHandler
                    MsgBox("Not found the chief ray.", 0, AppName)
				Else
                    MsgBox("指定された位置に入射する主光線は定義できません", 0, AppName)
				End If
				Exit Sub
			Else
			End If
		Else
		End If
		
	End Sub
End Module
