' Draws the spot diagram for the current wavelength on the form, computes RMS spot statistics,
' draws them as text with an optional Airy circle, and writes spot data to a text file. Every
' routine works on shared state: the ComAnalysis arrays indexed by ray and wavelength, and
' DEFINI's plot origin (as_xzero, as_yzero), scales and chief-ray values. StatSpdData runs once
' per wavelength and fills slot iWave. It then fills slot 0, which PlotStatSpd_Form reads.
' SaveSpdData is also called once per wavelength, in order from iwStart to iwEnd, because file
' number 9 stays open between those calls.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class RoutG
    Inherits System.Windows.Forms.Form

#Region "Definition of a spot diagram"
#Region "Plot of a spot diagram"
    ''' <summary>
    ''' Draws each ray of wavelength iWave as that wavelength's digit, centred on the ray's scaled
    ''' position. Y is subtracted from as_yzero because screen y grows downward. Example:
    ''' as_xzero=200, X=0.5, as_xsca=100 and a text width of 6 give x=247 for the first copy and
    ''' x=147 for its mirror.
    ''' </summary>
    Private Sub PlotSPDdata_Form()
        Dim SpotR, SpotX, SpotY As Double
        Dim i As Integer
        Dim OutStr As String
        Dim CRT As Double
        Dim Mojix, Mojiy, LinW, LinX, LinY As Single
        Dim Grapx As Graphics = Me.CreateGraphics()
        Dim Fon As New System.Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Brs As New SolidBrush(Color.Black)
        Dim Sig As New SizeF
        Sig = New SizeF()
        ' Wavelengths 1 to 5 get their own colour; any other index keeps the black the brush
        ' started with.
        If iWave = 1 Then
            Brs.Color = Color.DarkGreen
        ElseIf iWave = 2 Then
            Brs.Color = Color.Blue
        ElseIf iWave = 3 Then
            Brs.Color = Color.Red
        ElseIf iWave = 4 Then
            Brs.Color = Color.Cyan
        ElseIf iWave = 5 Then
            Brs.Color = Color.Magenta
        End If
        Dim Fon2 As New System.Drawing.Font("ＭＳ 明朝", 5, FontStyle.Regular)

        Dim iw As Integer
        ' Only the pass where iw equals iWave does any work, so each call draws at most one
        ' wavelength.
        For iw = 1 To DEFINI.Nwave
            If iw = iWave Then
                Dim NSP As Integer = ComAnalysis.NSPDsave(iWave)
                For i = 1 To NSP
                    ' Only entries whose SPDtran value is 0 are drawn, the same test the weighted
                    ' pass in StatSpdData uses.
                    If ComAnalysis.SPDtran(i, iWave) = 0 Then
                        OutStr = iWave.ToString("0")
                        Sig = Grapx.MeasureString(OutStr, Fon2)
                        ' CRT and SpotY hold the label's measured width and height here, and half
                        ' of each is subtracted so the digit is centred on the point.
                        CRT = Sig.Width
                        SpotY = Sig.Height
                        Mojix = CType(DEFINI.as_xzero + ComAnalysis.SPDXsave(i, iWave) * DEFINI.as_xsca - CRT * 0.5, Single)
                        Mojiy = CType(DEFINI.as_yzero - ComAnalysis.SPDYsave(i, iWave) * DEFINI.as_ysca - SpotY * 0.5, Single)
                        Grapx.DrawString(OutStr, Fon2, Brs, Mojix, Mojiy)
                        ' The second copy negates X and keeps Y, so the plotted pattern is
                        ' symmetric about the vertical axis through as_xzero.
                        Mojix = CType(DEFINI.as_xzero - ComAnalysis.SPDXsave(i, iWave) * DEFINI.as_xsca - CRT * 0.5, Single)
                        Mojiy = CType(DEFINI.as_yzero - ComAnalysis.SPDYsave(i, iWave) * DEFINI.as_ysca - SpotY * 0.5, Single)
                        Grapx.DrawString(OutStr, Fon2, Brs, Mojix, Mojiy)
                    End If
                Next i
            End If
        Next iw

        ' The fonts, brush and Graphics created above are released here, and then the OutP control
        ' is asked to repaint.
        Fon.Dispose()
        Fon2.Dispose()
        Brs.Dispose()
        Grapx.Dispose()
        OutP.Invalidate()
    End Sub
#End Region
#Region "Statistics of a spot diagram"

    ''' <summary>
    ''' A FormOrPicFlag of 0 draws on the form itself; any other value takes the picture-box route.
    ''' </summary>
    Private Sub PlotStatSpd()
        If ComAnalysis.FormOrPicFlag = 0 Then
            Call PlotStatSpd_Form()
        Else
            Call PlotStatSpd_PicBox()
        End If
    End Sub

    ''' <summary>
    ''' Writes three text rows at the bottom of the client area from slot 0 (RMS radii, centroid)
    ''' and slot 1 (Airy radius). Numbers use five fixed decimals for zero or for magnitudes from
    ''' 0.001 up to 1000, and scientific form otherwise, e.g. 12.3 gives "12.30000" and 0.0005 gives
    ''' "5.000E-04".
    ''' </summary>
    Private Sub PlotStatSpd_Form()
        Dim Value As Double
        Dim NumStr As String
        Dim CRT As Double
        Dim HeightOfSTR As Double
        Dim OutStr As String
        Dim LineX1, LineY1 As Double
        Dim Grapx As Graphics = Me.CreateGraphics()
        Dim Fon As New System.Drawing.Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim Brs As New SolidBrush(Color.Black)
        Dim Sig As New SizeF
        Sig = New SizeF()
        Value = ComAnalysis.SPDR(0)
        ' Zero is tested first because otherwise it would satisfy the < 0.001 test and print in
        ' exponent form.
        If Math.Abs(Value) = 0 Then
            NumStr = Value.ToString("0.00000")
        ElseIf Math.Abs(Value) >= 1000 Or Math.Abs(Value) < 0.001 Then
            NumStr = Value.ToString("0.000E+00")
        Else
            NumStr = Value.ToString("0.00000")
        End If
        If ComAnalysis.Language = "ENG" Then
            OutStr = "RMS Spot Radius R=" & NumStr & " Ry="
        Else
            OutStr = "RMSスポット半径 R=" & NumStr & " Ry="
        End If

        Value = ComAnalysis.SPDY(0)
        If Math.Abs(Value) = 0 Then
            NumStr = Value.ToString("0.00000")
        ElseIf Math.Abs(Value) >= 1000 Or Math.Abs(Value) < 0.001 Then
            NumStr = Value.ToString("0.000E+00")
        Else
            NumStr = Value.ToString("0.00000")
        End If
        OutStr = OutStr & NumStr & " Rx="
        Value = ComAnalysis.SPDX(0)
        If Math.Abs(Value) = 0 Then
            NumStr = Value.ToString("0.00000")
        ElseIf Math.Abs(Value) >= 1000 Or Math.Abs(Value) < 0.001 Then
            NumStr = Value.ToString("0.000E+00")
        Else
            NumStr = Value.ToString("0.00000")
        End If
        OutStr &= NumStr
        Sig = Grapx.MeasureString(OutStr, Fon)
        CRT = Sig.Width
        HeightOfSTR = Sig.Height
        LineX1 = HeightOfSTR
        ' The rows sit at the client height minus 3, 2 and 1 measured text heights, so they stack
        ' upward from the bottom edge.
        LineY1 = ClientRectangle.Height - HeightOfSTR * 3
        Dim LinX, LinY As Single
        LinY = CType(LineY1, Single)
        LinX = CType(LineX1, Single)
        Brs.Color = Color.Black
        Grapx.DrawString(OutStr, Fon, Brs, LinX, LinY)

        ' The centroid is shown relative to the chief-ray Y in ChiefMemory(1). DX is a fixed text
        ' "0.00000", matching StatSpdData, which always stores an X centroid of 0.
        Value = ComAnalysis.SPDYcent(0) - DEFINI.ChiefMemory(1)
        NumStr = Value.ToString("0.00000")
        If ComAnalysis.Language = "ENG" Then
            OutStr = "Spot Centroid(DY,DX)=(" & NumStr & ",0.00000) "
        Else
            OutStr = "スポット重心 (DY,DX)=(" & NumStr & ",0.00000) "
        End If
        LineX1 = HeightOfSTR
        LineY1 = ClientRectangle.Height - HeightOfSTR * 2
        LinY = CType(LineY1, Single)
        LinX = CType(LineX1, Single)
        Grapx.DrawString(OutStr, Fon, Brs, LinX, LinY)

        ' The Airy radius shown and circled is the one for wavelength 1, not a slot-0 value.
        Value = ComAnalysis.DiffLimit(1)
        If Math.Abs(Value) = 0 Then
            NumStr = Value.ToString("0.00000")
        ElseIf Math.Abs(Value) >= 1000 Or Math.Abs(Value) < 0.001 Then
            NumStr = Value.ToString("0.000E+00")
        Else
            NumStr = Value.ToString("0.00000")
        End If
        If ComAnalysis.Language = "ENG" Then
            OutStr = "Airy Disc Radius = " & NumStr
        Else
            OutStr = "エアリーディスク半径 = " & NumStr
        End If
        Sig = Grapx.MeasureString(NumStr, Fon)
        CRT = Sig.Width
        HeightOfSTR = Sig.Height
        Brs.Color = Color.Black
        LineX1 = HeightOfSTR
        LineY1 = ClientRectangle.Height - HeightOfSTR * 1
        LinY = CType(LineY1, Single)
        LinX = CType(LineX1, Single)
        Grapx.DrawString(OutStr, Fon, Brs, LinX, LinY)
        Brs.Color = Color.Black
        Dim SPx, SPy, SPw, SPh As Single
        ' The circle is centred on the plot origin. Its bounding box starts one scaled radius left
        ' of and above the origin and is two radii wide, e.g. radius 0.002 with as_xsca 10000
        ' gives a 40-pixel box starting 20 pixels left of the origin.
        If ComAnalysis.IAiryDisk = 1 Then
            SPx = CType(DEFINI.as_xzero - Value * DEFINI.as_xsca, Single)
            SPy = CType(DEFINI.as_yzero - Value * DEFINI.as_ysca, Single)
            SPw = CType(Value * 2 * DEFINI.as_xsca, Single)
            SPh = CType(Value * 2 * DEFINI.as_ysca, Single)
            Grapx.DrawEllipse(Pens.Red, SPx, SPy, SPw, SPh)
        End If
        Fon.Dispose()
        Brs.Dispose()
        Grapx.Dispose()
        OutP.Invalidate()
    End Sub
#End Region
    ''' <summary>
    ''' Computes statistics for wavelength iWave from SpdMemory rays whose column 0 is 0. The Y
    ''' centroid is the mean of column 3 plus ChiefMemory(1). RMS Y is taken about that centroid,
    ''' RMS X about zero, and R = sqrt(RY² + RX²). Slot 0 then receives either this wavelength's
    ''' values or, on the last wavelength, a weighted combination of all of them.
    ''' </summary>
    Private Sub StatSpdData()
        ComAnalysis.SPDR(iWave) = 0.0#
        ComAnalysis.SPDX(iWave) = 0.0#
        ComAnalysis.SPDY(iWave) = 0.0#
        ' Airy radius is 0.61 times WaveLen scaled by 0.001, divided by ImgNA. An ImgNA of 0 gives
        ' an infinite Double rather than an exception.
        ComAnalysis.DiffLimit(iWave) = 0.61 * ComAnalysis.WaveLen(iWave) * 0.001 / ComAnalysis.ImgNA
        ComAnalysis.SPDYcent(iWave) = 0.0#
        ComAnalysis.SPDXcent(iWave) = 0.0#
        Dim i As Short
        Dim NTRA As Integer = 0
        Dim Mesge As String
        Dim SUMWGT As Double
        Dim j As Integer
        Dim SumTY, SumTX As Double
        Dim SUMY As Double = 0.0#
        Dim SUMX As Double = 0.0#
        ' The first pass only counts rays and sums their Y. With no qualifying ray a message is
        ' shown and the routine exits, leaving this wavelength's results at zero and slot 0
        ' unchanged.
        For i = 1 To Nspdi
            If ComAnalysis.SpdMemory(i, 0) = 0 Then
                NTRA += 1
                SUMY = SUMY + ComAnalysis.SpdMemory(i, 3) + DEFINI.ChiefMemory(1)
            End If
        Next i
        If NTRA > 0 Then
            ComAnalysis.SPDYcent(iWave) = SUMY / NTRA
            ComAnalysis.SPDXcent(iWave) = 0
        Else
            If ComAnalysis.Language = "ENG" Then
                Mesge = "No trans rays (Wavelength " & iWave & ")"
            Else
                Mesge = "透過光線がありません（波長" & iWave & ")"
            End If
            MsgBox(Mesge, , DEFINI.AppName)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        If Nspdi <= 0 Then
            If ComAnalysis.Language = "ENG" Then
                Mesge = "No trans rays (Wavelength " & iWave & ")"
            Else
                Mesge = "透過光線がありません（波長" & iWave & ")"
            End If
            MsgBox(Mesge, , DEFINI.AppName)
        Else
            ' The second pass sums squared deviations. Example: chief Y 0 and ray Y values 1 and 3
            ' give centroid 2, so SPDY = sqrt((1+1)/2) = 1.
            NTRA = 0
            For i = 1 To Nspdi
                If ComAnalysis.SpdMemory(i, 0) = 0 Then
                    NTRA += 1
                    ComAnalysis.SPDY(iWave) +=
                                     (ComAnalysis.SpdMemory(i, 3) + DEFINI.ChiefMemory(1) - ComAnalysis.SPDYcent(iWave)) ^ 2
                    ComAnalysis.SPDX(iWave) += (ComAnalysis.SpdMemory(i, 4)) ^ 2
                End If
            Next i
            If NTRA > 0 Then
                ComAnalysis.SPDY(iWave) = Math.Sqrt(ComAnalysis.SPDY(iWave) / NTRA)
                ComAnalysis.SPDX(iWave) = Math.Sqrt(ComAnalysis.SPDX(iWave) / NTRA)
            Else
                If ComAnalysis.Language = "ENG" Then
                    Mesge = "No trans rays (Wavelength " & iWave & ")"
                Else
                    Mesge = "透過光線がありません（波長" & iWave & ")"
                End If
                MsgBox(Mesge, , DEFINI.AppName)
            End If
            ComAnalysis.SPDR(iWave) = Math.Sqrt(ComAnalysis.SPDY(iWave) ^ 2 + ComAnalysis.SPDX(iWave) ^ 2)
        End If
        ' When a specific wavelength is selected (SPDwaveNbr not 0), that wavelength's results are
        ' copied into slot 0 for display.
        If ComAnalysis.SPDwaveNbr <> 0 Then
            ComAnalysis.SPDR(0) = ComAnalysis.SPDR(iWave)
            ComAnalysis.SPDY(0) = ComAnalysis.SPDY(iWave)
            ComAnalysis.SPDX(0) = ComAnalysis.SPDX(iWave)
            ComAnalysis.SPDYcent(0) = ComAnalysis.SPDYcent(iWave)
            ComAnalysis.SPDXcent(0) = ComAnalysis.SPDXcent(iWave)
        End If
        If ComAnalysis.SPDwaveNbr = 0 And DEFINI.Nwave > 1 Then
            If iWave = DEFINI.Nwave Then
                Dim NTR As Integer
                ComAnalysis.SPDY(0) = 0
                ComAnalysis.SPDX(0) = 0
                SUMWGT = 0
                For j = 1 To DEFINI.Nwave
                    SUMWGT = SUMWGT + ComAnalysis.WaveWgt(j)
                Next j
                ComAnalysis.SPDYcent(0) = 0
                ComAnalysis.SPDXcent(0) = 0
                For j = 1 To DEFINI.Nwave
                    ' The combined centroid is the WaveWgt-weighted mean of the per-wavelength
                    ' centroids, each weight divided by SUMWGT.
                    ComAnalysis.SPDYcent(0) = ComAnalysis.SPDYcent(0) + ComAnalysis.SPDYcent(j) * ComAnalysis.WaveWgt(j) / SUMWGT
                    ComAnalysis.SPDXcent(0) = ComAnalysis.SPDXcent(0) + ComAnalysis.SPDXcent(j) * ComAnalysis.WaveWgt(j) / SUMWGT
                Next j
                ComAnalysis.SPDY(0) = 0
                ComAnalysis.SPDX(0) = 0
                ComAnalysis.SPDR(0) = 0
                For j = 1 To DEFINI.Nwave
                    ' A wavelength with no transmitted rays adds nothing to the sums, but its
                    ' weight still counts in SUMWGT.
                    If ComAnalysis.NSPDtran(j) > 0 Then
                        SumTY = 0
                        SumTX = 0
                        For NTR = 1 To ComAnalysis.NSPDsave(j)
                            If ComAnalysis.SPDtran(NTR, j) = 0 Then
                                SumTY = SumTY + (ComAnalysis.SPDYsave(NTR, j) + DEFINI.ChiefMemory(1) - ComAnalysis.SPDYcent(0)) ^ 2
                                SumTX = SumTX + (ComAnalysis.SPDXsave(NTR, j)) ^ 2
                            End If
                        Next NTR
                        ComAnalysis.SPDY(j) = SumTY / ComAnalysis.NSPDtran(j)
                        ComAnalysis.SPDX(j) = SumTX / ComAnalysis.NSPDtran(j)
                        ComAnalysis.SPDY(0) = ComAnalysis.SPDY(0) + ComAnalysis.SPDY(j) * ComAnalysis.WaveWgt(j) / SUMWGT
                        ComAnalysis.SPDX(0) = ComAnalysis.SPDX(0) + ComAnalysis.SPDX(j) * ComAnalysis.WaveWgt(j) / SUMWGT
                    End If
                Next j
                ComAnalysis.SPDY(0) = Math.Sqrt(ComAnalysis.SPDY(0))
                ComAnalysis.SPDX(0) = Math.Sqrt(ComAnalysis.SPDX(0))
                ' For an on-axis field (both object coordinates 0), the Y RMS value is copied into
                ' X before R is formed.
                If DEFINI.RayObjYV = 0 And DEFINI.RayObjXV = 0 Then
                    ComAnalysis.SPDX(0) = ComAnalysis.SPDY(0)
                End If
                ComAnalysis.SPDR(0) = Math.Sqrt(ComAnalysis.SPDY(0) ^ 2 + ComAnalysis.SPDX(0) ^ 2)
            End If
        End If
    End Sub

#End Region

#Region "Save spot data"
    ''' <summary>
    ''' Call once per wavelength from iwStart to iwEnd. The call where iWave equals iwStart opens
    ''' SpdData.txt under SavePath as file 9 and writes the header; each call appends one block; the
    ''' iwEnd call closes the file. The parameters are late-bound Objects, and iSaveError comes back
    ''' as 0 on success or as the failing wavelength index.
    ''' </summary>
    Private Sub SaveSpdData(ByRef iwStart As Object, ByRef iwEnd As Object, ByRef iWave As Object, ByRef Nspdi As Object, ByRef iSaveError As Object)
        Dim SPDFILE As String
        Dim TextHeader, OutStr As String
        Dim i As Integer
        Dim OutNum As Double

        iSaveError = 0
        On Error GoTo SaveErrorspd
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If iWave = iwStart Then
            SPDFILE = DEFINI.SavePath & "\SpdData.txt"
            FileOpen(9, SPDFILE, OpenMode.Output)
            TextHeader = DEFINI.LensHeadder
            OutStr = "Spot Diagram Data - " & TextHeader
            ' Print continues the current line and PrintLine ends it. So the six ChiefMemory
            ' values share one line, and SPDwaveNbr, iwStart and iwEnd share the next.
            PrintLine(9, TextHeader)
            Print(9, "ChiefMemory(1), ChiefMemory(2), ChiefMemory(3), ChiefMemory(10), ChiefMemory(11), ChiefMemory(12)")
            OutNum = DEFINI.ChiefMemory(1)
            OutStr = VB6.Format(OutNum, "0.000000E+00")
            OutStr = " " & VB6.Format(OutStr, "@@@@@@@@@@@@@@@@")
            Print(9, OutNum)
            OutNum = DEFINI.ChiefMemory(2)
            OutStr = VB6.Format(OutNum, "0.000000E+00")
            OutStr = " " & VB6.Format(OutStr, "@@@@@@@@@@@@@@@@")
            Print(9, OutNum)
            OutNum = DEFINI.ChiefMemory(3)
            OutStr = VB6.Format(OutNum, "0.000000E+00")
            OutStr = " " & VB6.Format(OutStr, "@@@@@@@@@@@@@@@@")
            Print(9, OutNum)
            OutNum = DEFINI.ChiefMemory(4)
            OutStr = VB6.Format(OutNum, "0.000000E+00")
            OutStr = " " & VB6.Format(OutStr, "@@@@@@@@@@@@@@@@")
            Print(9, OutNum)
            OutNum = DEFINI.ChiefMemory(5)
            OutStr = VB6.Format(OutNum, "0.000000E+00")
            OutStr = " " & VB6.Format(OutStr, "@@@@@@@@@@@@@@@@")
            Print(9, OutNum)
            OutNum = DEFINI.ChiefMemory(6)
            OutStr = VB6.Format(OutNum, "0.000000E+00")
            OutStr = " " & VB6.Format(OutStr, "@@@@@@@@@@@@@@@@")
            PrintLine(9, OutNum)
            ' "####0" followed by "@@@@@" right-aligns an integer in five characters, e.g. 3
            ' becomes "    3", written after a leading space.
            OutStr = " " & VB6.Format(VB6.Format(ComAnalysis.SPDwaveNbr, "####0"), "@@@@@")
            Print(9, OutStr)
            OutStr = " " & VB6.Format(VB6.Format(iwStart, "####0"), "@@@@@")
            Print(9, OutStr)
            OutStr = " " & VB6.Format(VB6.Format(iwEnd, "####0"), "@@@@@")
            PrintLine(9, OutStr)
        End If
        ' Each wavelength block has a ray-count line and a column label line. It then has one line
        ' per ray, holding the index and SpdMemory columns 3, 4, 6, 7 and 8.
        OutStr = "Nspdi= " & VB6.Format(VB6.Format(Nspdi, "####0"), "@@@@@")
        PrintLine(9, OutStr)
        PrintLine(9, "SpdMemory(j,3),SpdMemory(j.4),L,K,M")
        If Nspdi > 0 Then
            For i = 1 To Nspdi
                OutNum = i
                OutStr = " " & VB6.Format(VB6.Format(i, "####0"), "@@@@@")
                Print(9, OutStr)
                OutNum = ComAnalysis.SpdMemory(i, 3)
                OutStr = VB6.Format(OutNum, "####0.000000E+00")
                OutStr = " " & VB6.Format(OutStr, "@@@@@@@@@@@@@@@@")
                Print(9, OutNum)
                OutNum = ComAnalysis.SpdMemory(i, 4)
                OutStr = VB6.Format(OutNum, "0.000000E+00")
                OutStr = " " & VB6.Format(OutStr, "@@@@@@@@@@@@@@@@")
                Print(9, OutNum)
                OutNum = ComAnalysis.SpdMemory(i, 6)
                OutStr = VB6.Format(OutNum, "0.000000E+00")
                OutStr = " " & VB6.Format(OutStr, "@@@@@@@@@@@@@@@@")
                Print(9, OutNum)
                OutNum = ComAnalysis.SpdMemory(i, 7)
                OutStr = VB6.Format(OutNum, "0.000000E+00")
                OutStr = " " & VB6.Format(OutStr, "@@@@@@@@@@@@@@@@")
                Print(9, OutNum)
                OutNum = ComAnalysis.SpdMemory(i, 8)
                OutStr = VB6.Format(OutNum, "0.000000E+00")
                OutStr = " " & VB6.Format(OutStr, "@@@@@@@@@@@@@@@@")
                PrintLine(9, OutNum)
            Next i
        End If
        ' The file is closed only on the iwEnd call, so a sequence stopped earlier leaves file 9
        ' open.
        If iWave = iwEnd Then
            FileClose(9)
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' On any error this handler records iWave in iSaveError, restores the cursor and closes file 9. It
' then shows a path message for error 76 (with the file name) or a generic one otherwise, in the
' selected language.
SaveErrorspd:
        iSaveError = iWave
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        FileClose(9)
        If ComAnalysis.Language = "ENG" Then
            If Err.Number = 76 Then
                MsgBox("File Path not found.--SaveSpdData" & vbCr & vbLf & SPDFILE, , DEFINI.AppName)
            Else
                MsgBox("Unexpected Error--SaveSpdData", , DEFINI.AppName)
            End If
        Else
            If Err.Number = 76 Then
                MsgBox("パスが見つかりません。--SaveSpdData" & vbCr & vbLf & SPDFILE, , DEFINI.AppName)
            Else
                MsgBox("予期しないエラーが発生しました--SaveSpdData", , DEFINI.AppName)
            End If
        End If
    End Sub
#End Region
End Class
