' Builds a plain-text, column-aligned listing of the current lens prescription and evaluation
' settings from shared state in DEFINI, COMAnalysis, RevPoland and NMinterface, and either copies
' it to the clipboard or only hands it back. LensListClip writes the text into the ByRef Moji
' section by section: a per-surface table, a refractive index table, then pickup, solve,
' obscuration, aspheric and decenter sections, evaluation conditions and, when DevelopMode is
' nonzero, graph scales. The pickup, solve, obscuration, aspheric and decenter sections appear
' only when at least one surface qualifies, guarded by a once-only header flag. When WindowOutFlag
' is 0 it also fills the clipboard, shows an English or Japanese message and then calls
' LensListOut.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class Rout
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Moji is overwritten, not appended to. On return it holds the full listing, or after an error
	''' the text built so far. WindowOutFlag 0 means clipboard, message box and LensListOut; any
	''' other value only returns the text.
	''' </summary>
	Private Sub LensListClip(ByRef Moji As String, ByRef WindowOutFlag As Integer)
	    ' Any runtime error jumps to ErrorHandler, which only restores the cursor and exits
	    ' without reporting anything.
	    On Error GoTo ErrorHandler
	    ' In VB.NET both a and b are String. a is the scratch field reused for every piece of
	    ' text; b holds only the final message.
	    Dim a, b As String
	    Dim n, i As Short
	    Dim ii As Short

        ' The wait cursor is reset on every exit path: before the message box, at the normal end
        ' and in ErrorHandler.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


        ' Starting from the header discards whatever text the caller passed in.
        Moji = DEFINI.LensHeadder & vbCrLf & vbCrLf

        a = "  ***** 各面データ *****"
	    Moji = Moji & a & vbCrLf
	    a = "   No."
	    Moji = Moji & a
	    a = "      曲率半径  "
	    Moji = Moji & a
	    a = "        面間隔  "
	    Moji = Moji & a
        a = "          媒質  "
	    Moji = Moji & a

        ' n is the number of index columns in the surface table, at most one. With Nwave = 3 only
        ' N1 is shown here, and the full set appears in the later index table; with Nwave = 0 no N
        ' column is printed.
        If DEFINI.Nwave >= 2 Then
            n = 1
        Else
            n = DEFINI.Nwave
        End If
        For i = 1 To n
            a = "      N" & Format(i, "0") & "   "
            Moji = Moji & a
        Next i

	    ' The Abbe column needs three wavelengths because it uses N1, N2 and N3.
	    If DEFINI.Nwave >= 3 Then
	        a = "    ｱｯﾍﾞ数"
	        Moji = Moji & a
	    End If
	    a = "  有効半径"
	    Moji = Moji & a
	    a = "     付加データ"
	    Moji = Moji & a & vbCrLf

	    Dim R As Double
	    Dim W As Double
		' One row per surface, 0 through Msurf inclusive, so every per-surface array read below
		' must reach index Msurf.
		For i = 0 To DEFINI.Msurf
            a = String.Format("{0,6:0}", i)
            Moji = Moji & a

            ' Zero is printed fixed so it reads 0.000000 rather than 0.000E+00. Magnitudes of at
            ' least 99999.99999 or at most 0.00001 switch to exponent form to fit 14 columns:
            ' 150000 becomes 1.500E+05, while 25.4 stays 25.400000.
            R = DEFINI.Rd(i)
			If R = 0 Then
                a = String.Format("{0,14:0.000000}", R)
            Else
                If Math.Abs(R) >= 99999.99999 Or Math.Abs(R) <= 0.00001 Then
                    a = String.Format("{0,14:0.000E+00}", R)
                Else
                    a = String.Format("{0,14:0.000000}", R)
                End If
            End If

            ' A solve mark takes precedence over a pickup mark when both are set. Otherwise two
            ' blanks keep the next column aligned.
            If COMAnalysis.iSolvCv(i) <> 0 Then
                a = a & " S"
            ElseIf COMAnalysis.PickCoef(i, 1) <> 0 Then
                a = a & " P"
            Else
                a = a & "  "
            End If

            Moji = Moji & a

            ' Thickness uses the same number format and the same solve-before-pickup marker rule
            ' as the radius, with iSolvTh and PickCoef column 2.
            R = DEFINI.Th(i)
            If R = 0 Then
                a = String.Format("{0,14:0.000000}", R)
            Else
                If Math.Abs(R) >= 99999.99999 Or Math.Abs(R) <= 0.00001 Then
                    a = String.Format("{0,14:0.000E+00}", R)
                Else
                    a = String.Format("{0,14:0.000000}", R)
                End If
            End If
            If COMAnalysis.iSolvTh(i) <> 0 Then
                a = a & " S"
            ElseIf COMAnalysis.PickCoef(i, 2) <> 0 Then
                a = a & " P"
            Else
                a = a & "  "
            End If
            Moji = Moji & a

            Dim WGL As String
            WGL = DEFINI.GLname(i)
            ' s_pointer is shared RevPoland state. It is reset for each surface before nextString
            ' reads the medium name from WGL into a.
            RevPoland.s_pointer = 0
            Call COMAnalysis.nextString(WGL, a)
            a = String.Format("{0,14}", a)
            ' The medium has no solve, so only PickCoef column 3 can mark it.
            If COMAnalysis.PickCoef(i, 3) <> 0 Then
                a = a & " P"
            Else
                a = a & "  "
            End If
            Moji = Moji & a

            ' When DispRN is 0 the index is shown as an absolute value, which hides any sign
            ' stored in Rn. The exponent thresholds are 1000 and 0.001 because this column is only
            ' 11 wide.
            For ii = 1 To n
                If COMAnalysis.DispRN <> 0 Then
                    R = DEFINI.Rn(i, ii)
                Else
                    R = Math.Abs(DEFINI.Rn(i, ii))
                End If
                If R = 0 Then
                    a = String.Format("{0,11:0.000000}", R)
                Else
                    If Math.Abs(R) >= 1000 Or Math.Abs(R) <= 0.001 Then
                        a = String.Format("{0,11:0.000E+00}", R)
                    Else
                        a = String.Format("{0,11:0.000000}", R)
                    End If
                End If
                Moji = Moji & a
            Next ii

            ' The Abbe number is (|N1| - 1) / (|N2| - |N3|); for example, N1 = 1.5168, N2 =
            ' 1.52238 and N3 = 1.51432 give 0.5168 / 0.00806 ≈ 64.12. When N2 equals N3, as in air
            ' where every index is 1, R stays 0 and a dash is printed instead of a division.
            If DEFINI.Nwave >= 3 Then
                R = 0
                If DEFINI.Rn(i, 2) <> DEFINI.Rn(i, 3) Then
                    R = (Math.Abs(DEFINI.Rn(i, 1)) - 1) / (Math.Abs(DEFINI.Rn(i, 2)) - Math.Abs(DEFINI.Rn(i, 3)))
                End If
                If R = 0 Then
                    a = "    -     "
                Else
                    If Math.Abs(R) >= 1000 Or Math.Abs(R) <= 0.001 Then
                        a = String.Format("{0,10:0.00E+00}", R)
                    Else
                        a = String.Format("{0,10:0.00}", R)
                    End If
                End If
                Moji = Moji & a
            End If

            ' The clear aperture radius uses a 10-wide column with 1000 and 0.001 as exponent
            ' thresholds.
            R = DEFINI.Clap(i)
            If R = 0 Then
                a = String.Format("{0,10:0.000}", R)
            Else
                If Math.Abs(R) >= 1000 Or Math.Abs(R) <= 0.001 Then
                    a = String.Format("{0,10:0.00E+00}", R)
                Else
                    a = String.Format("{0,10:0.000}", R)
                End If
            End If
            Moji = Moji & a

            ' CAcom gets a leading blank and is right-aligned to 4 characters. Longer text is not
            ' cut, so it shifts the marker words that follow.
            a = " " & DEFINI.CAcom(i)
            a = String.Format("{0,4}", a)
            Moji = Moji & a
            ' These three markers use the same tests as the obscuration, aspheric and decenter
            ' sections below, so every marked surface also has a row there.
            If DEFINI.COBS(i) <> 0 Then
                a = " 遮蔽有"
                a = String.Format("{0,5}", a)
                Moji = Moji & a
            End If

            If DEFINI.Conic(i) <> 0 Or DEFINI.IASPV(i) = 1 Then
                a = " 非球面"
                a = String.Format("{0,5}", a)
                Moji = Moji & a
            End If

            If DEFINI.ITILT(i) <> 0 Then
                a = " 偏芯有"
                a = String.Format("{0,5}", a)
                Moji = Moji & a
            End If

            Moji = Moji & vbCrLf

        Next i
        Moji = Moji & vbCrLf


        ' With fewer than two wavelengths the surface table already shows every index column, so
        ' the index table is skipped.
        If DEFINI.Nwave < 2 Then GoTo L100

        a = "  ***** 屈折率 *****"
        Moji = Moji & a & vbCrLf
        ' The note explains the wavelength order the Abbe formula assumes and is printed only when
        ' the Abbe column exists.
        If DEFINI.Nwave >= 3 Then
            a = "アッベ数(N1-1)/(N2-N3)は、第1、2、3波長がそれぞれd線、F線、C線を想定した値です。"
            a = a & vbCrLf & "但し、第1波長が0.546ﾐｸﾛﾝの場合は、e線、F'線、C'線を想定します。"
            a = a & vbCrLf & "N1,N2,N3には、対応した屈折率がセットされているものとしています。"
            Moji = Moji & a & vbCrLf & vbCrLf
        End If

        a = "面番号"
        Moji = Moji & a
        a = "            媒質"
        Moji = Moji & a
        ' Unlike the surface table, this header and the rows below list all Nwave index columns.
        For i = 1 To DEFINI.Nwave
            a = "         N" & Format(i, "0") & "     "
            a = String.Format("{0,13}", a)
            Moji = Moji & a
        Next i
        If DEFINI.Nwave >= 3 Then
            a = "ｱｯﾍﾞ数"
            a = String.Format("{0,13}", a)
            Moji = Moji & a
        End If
        Moji = Moji & vbCrLf

        For i = 0 To DEFINI.Msurf
            a = String.Format("{0,6:0}", i)
            Moji = Moji & a

            Dim WGL As String
            WGL = DEFINI.GLname(i)
            RevPoland.s_pointer = 0
            Call COMAnalysis.nextString(WGL, a)
            a = String.Format("{0,16}", a)
            Moji = Moji & a

            ' The wider 16-column field uses 99999.99999 and 0.00001 as exponent thresholds again.
            For ii = 1 To DEFINI.Nwave
                If COMAnalysis.DispRN <> 0 Then
                    R = DEFINI.Rn(i, ii)
                Else
                    R = Math.Abs(DEFINI.Rn(i, ii))
                End If
                If R = 0 Then
                    a = String.Format("{0,16:0.000000}", R)
                Else
                    If Math.Abs(R) >= 99999.99999 Or Math.Abs(R) <= 0.00001 Then
                        a = String.Format("{0,16:0.000E+00}", R)
                    Else
                        a = String.Format("{0,16:0.000000}", R)
                    End If
                End If
                Moji = Moji & a
            Next ii
            ' This uses the same Abbe formula as the surface table, but in a 16-wide column with
            ' six decimals in fixed form and two in exponent form.
            If DEFINI.Nwave >= 3 Then
                R = 0
                If DEFINI.Rn(i, 2) <> DEFINI.Rn(i, 3) Then
                    R = (Math.Abs(DEFINI.Rn(i, 1)) - 1) / (Math.Abs(DEFINI.Rn(i, 2)) - Math.Abs(DEFINI.Rn(i, 3)))
                End If
                If R = 0 Then
                    a = "        -       "
                Else
                    If Math.Abs(R) >= 99999.99999 Or Math.Abs(R) <= 0.00001 Then
                        a = String.Format("{0,16:0.00E+00}", R)
                    Else
                        a = String.Format("{0,16:0.000000}", R)
                    End If
                End If
                Moji = Moji & a
            End If

            Moji = Moji & vbCrLf
        Next i
        Moji = Moji & vbCrLf

L100:


        ' isf makes each optional section print its header only before its first qualifying row.
        Dim isf As Short
        isf = 0
        ' Pickups are listed only for surfaces 2 through Msurf - 1. A pickup on surface 0, 1 or
        ' Msurf is marked P in the surface table but gets no row here.
        For i = 2 To DEFINI.Msurf - 1
            If COMAnalysis.PickCoef(i, 1) <> 0 Or COMAnalysis.PickCoef(i, 2) <> 0 Or COMAnalysis.PickCoef(i, 3) <> 0 Then
                If isf = 0 Then
                    a = "  ***** ピックアップ指定 *****"
                    Moji = Moji & a & vbCrLf
                    a = "面番号"
                    Moji = Moji & a & " （指定項目,正負係数,参照面番号）" & vbCrLf
                    isf = 1
                End If
                a = String.Format("{0,5:0}", i)
                Moji = Moji & a
                ' ii selects the item (1 radius, 2 thickness, 3 index), matching the PickCoef
                ' columns behind the P marks. Only the sign of the coefficient is printed, and the
                ' reference surface is zero-padded: PickCoef(5, 2) = -1 with PickRefSurf(5, 2) = 3
                ' gives row 5 with the thickness item, -1 and 03.
                For ii = 1 To 3
                    If ii = 1 Then a = "  （曲率半径, "
                    If ii = 2 Then a = "  （面間隔, "
                    If ii = 3 Then a = "  （屈折率, "
                    If COMAnalysis.PickCoef(i, ii) <> 0 Then
                        Moji = Moji & a
                        If COMAnalysis.PickCoef(i, ii) > 0 Then a = " +1,"
                        If COMAnalysis.PickCoef(i, ii) < 0 Then a = " -1,"
                        Moji = Moji & a
                        a = " " & String.Format("{0,2:00}", COMAnalysis.PickRefSurf(i, ii)) & ")"
                        Moji = Moji & a
                    End If
                Next ii
                Moji = Moji & vbCrLf
            End If
        Next i
        ' This blank line is added even when no pickup section was printed.
        Moji = Moji & vbCrLf


        isf = 0
        ' Solves are listed for surfaces 1 through Msurf - 1. A surface with both a curvature and
        ' a thickness solve gets two lines.
        For i = 1 To DEFINI.Msurf - 1
            If COMAnalysis.iSolvCv(i) <> 0 Or COMAnalysis.iSolvTh(i) <> 0 Then
                If isf = 0 Then
                    a = "  ***** ソルブ指定 *****" & vbCrLf
                    Moji = Moji & a
                    Moji = Moji & "面番号" & vbCrLf
                    isf = 1
                End If

                If COMAnalysis.iSolvCv(i) <> 0 Then
                    a = String.Format("{0,5:0}", i)
                    Moji = Moji & a
                    a = "  近軸軸上光線の射出傾角Uが "
                    Moji = Moji & a

                    ' Target values switch to exponent form at 100000 or at most 0.00001, and zero
                    ' stays fixed. ToString is given no width, so these lines are not
                    ' column-aligned.
                    W = COMAnalysis.CvSolV(i)
                    If W = 0 Then
                        a = W.ToString("0.000000")
                    Else
                        If System.Math.Abs(W) >= 100000 Or System.Math.Abs(W) <= 0.00001 Then
                            a = W.ToString("0.000E+00")
                        Else
                            a = W.ToString("0.000000")
                        End If
                    End If
                    Moji = Moji & a & " になるように曲率半径を決定" & vbCrLf
                End If
                If COMAnalysis.iSolvTh(i) <> 0 Then
                    a = String.Format("{0,5:0}", i)
                    Moji = Moji & a
                    a = "  近軸軸上光線の高さYが次面で "
                    Moji = Moji & a

                    W = COMAnalysis.ThSolV(i)
                    If W = 0 Then
                        a = W.ToString("0.000000")
                    Else
                        If System.Math.Abs(W) >= 100000 Or System.Math.Abs(W) <= 0.00001 Then
                            a = W.ToString("0.000E+00")
                        Else
                            a = W.ToString("0.000000")
                        End If
                    End If
                    Moji = Moji & a & " になるように面間隔を決定" & vbCrLf
                End If
            End If
        Next i

        ' Each remaining section puts its leading blank line inside the header block, so nothing
        ' extra is printed when no surface qualifies.
        isf = 0
        For i = 0 To DEFINI.Msurf
            If DEFINI.COBS(i) <> 0 Then
                If isf = 0 Then
                    Moji = Moji & vbCrLf
                    a = "  ***** 遮蔽面データ *****"
                    Moji = Moji & a & vbCrLf
                    a = "面番号"
                    Moji = Moji & a
                    a = "     遮蔽半径"
                    Moji = Moji & a & vbCrLf
                    isf = 1
                End If
                a = String.Format("{0,6:0}", i)
                Moji = Moji & a
                ' COBS serves both as the flag for listing the surface and as the printed
                ' obscuration radius.
                R = DEFINI.COBS(i)
                If R = 0 Then
                    a = String.Format("{0,13:0.000000}", R)
                Else
                    If Math.Abs(R) >= 100000 Or Math.Abs(R) <= 0.00001 Then
                        a = String.Format("{0,13:0.000E+00}", R)
                    Else
                        a = String.Format("{0,13:0.000000}", R)
                    End If
                End If
                Moji = Moji & a & vbCrLf
            End If
        Next i

        isf = 0
        For i = 0 To DEFINI.Msurf
            ' A surface counts as aspheric when its conic constant is nonzero or IASPV is 1. A row
            ' can therefore show a zero conic constant next to nonzero coefficients.
            If DEFINI.Conic(i) <> 0 Or DEFINI.IASPV(i) = 1 Then
                If isf = 0 Then
                    Moji = Moji & vbCrLf
                    a = "  ***** 非球面データ *****"
                    Moji = Moji & a & vbCrLf
                    a = "面番号"
                    Moji = Moji & a
                    a = "       円錐定数"
                    Moji = Moji & a
                    a = "       4次項係数"
                    Moji = Moji & a
                    a = "       6次項係数"
                    Moji = Moji & a
                    a = "       8次項係数"
                    Moji = Moji & a
                    a = "      10次項係数"
                    Moji = Moji & a & vbCrLf
                    isf = 1
                End If
                a = String.Format("{0,5:0}", i)
                Moji = Moji & a
                R = DEFINI.Conic(i)
                ' The conic constant and ASPV(i, 1) to ASPV(i, 4), headed as 4th to 10th order,
                ' are always in exponent form so small coefficients keep six significant decimals.
                ' The line break comes after the fourth coefficient.
                a = String.Format("{0,16:0.000000E+00}", R)
                Moji = Moji & a

                For ii = 1 To 4
                    R = DEFINI.ASPV(i, ii)
                    a = String.Format("{0,16:0.000000E+00}", R)
                    Moji = Moji & a
                    If ii = 4 Then Moji = Moji & vbCrLf
                Next ii
            End If
        Next i
        Moji = Moji & vbCrLf


        ' IC plays the same once-only header role as isf.
        Dim IC As Integer
        IC = 0
        For i = 0 To DEFINI.Msurf
            If DEFINI.ITILT(i) <> 0 Then
                If IC = 0 Then
                    Moji = Moji & vbCrLf
                    a = "  ***** 偏芯データ *****"
                    Moji = Moji & a & vbCrLf
                    a = "面番号"
                    Moji = Moji & a
                    a = "    Y-ディセンタ"
                    Moji = Moji & a
                    a = "    X-ディセンタ"
                    Moji = Moji & a
                    a = "     α-ティルト"
                    Moji = Moji & a
                    a = "     β-ティルト"
                    Moji = Moji & a
                    a = "     γ-ティルト"
                    Moji = Moji & a
                    Moji = Moji & vbCrLf
                    IC = 1
                End If
                a = String.Format("{0,6:0}", i)
                ' String.Format has already right-aligned the number to six characters, and the
                ' @@@@@@ format right-aligns to six as well.
                a = VB6.Format(a, "@@@@@@")
                Moji = Moji & a
                ' DEC column 1 is printed under the Y-decenter header and column 2 under X. The
                ' three TILT values follow under alpha, beta and gamma.
                W = DEFINI.DEC(i, 1)
                If W = 0 Then
                    a = String.Format("{0,16:0.000000}", W)
                Else
                    If Math.Abs(W) >= 100000 Or Math.Abs(W) <= 0.00001 Then
                        a = String.Format("{0,16:0.000E+00}", W)
                    Else
                        a = String.Format("{0,16:0.000000}", W)
                    End If
                End If
                Moji = Moji & a
                W = DEFINI.DEC(i, 2)
                If W = 0 Then
                    a = String.Format("{0,16:0.000000}", W)
                Else
                    If Math.Abs(W) >= 100000 Or Math.Abs(W) <= 0.00001 Then
                        a = String.Format("{0,16:0.000E+00}", W)
                    Else
                        a = String.Format("{0,16:0.000000}", W)
                    End If
                End If
                Moji = Moji & a

                For ii = 1 To 3
                    W = DEFINI.TILT(i, ii)
                    If W = 0 Then
                        a = String.Format("{0,16:0.000000}", W)
                    Else
                        If Math.Abs(W) >= 100000 Or Math.Abs(W) <= 0.00001 Then
                            a = String.Format("{0,16:0.000E+00}", W)
                        Else
                            a = String.Format("{0,16:0.000000}", W)
                        End If
                    End If
                    Moji = Moji & a
                    If ii = 3 Then Moji = Moji & vbCrLf
                Next ii
            End If
        Next i

        ' Evaluation conditions are always printed, for wavelengths 1 through Nwave, each with
        ' five decimals in ten columns.
        a = "  ***** 評価条件 ****"
        Moji = Moji & a & vbCrLf
        a = "          "
        Moji = Moji & a
        For i = 1 To DEFINI.Nwave
            a = "   第" & Format(i, "0") & "波長"
            Moji = Moji & a
        Next i
        Moji = Moji & vbCrLf

        a = "    "
        Moji = Moji & a
        a = "波長μ"
        Moji = Moji & a
        For i = 1 To DEFINI.Nwave
            a = String.Format("{0,10:0.00000}", COMAnalysis.WaveLen(i))
            Moji = Moji & a
        Next i
        Moji = Moji & vbCrLf

        a = "    "
        Moji = Moji & a
        a = "荷重  "
        Moji = Moji & a
        For i = 1 To DEFINI.Nwave
            a = String.Format("{0,10:0.00000}", COMAnalysis.WaveWgt(i))
            Moji = Moji & a
        Next i
        Moji = Moji & vbCrLf & vbCrLf

        a = "入射光線照準モードの指定："
        Moji = Moji & a
        ' Only the values 0 and 1 of RayAiming have text. Any other value leaves the label with no
        ' value and no line break, so the next label runs on the same line.
        If COMAnalysis.RayAiming = 0 Then Moji = Moji & "標準" & vbCrLf
        If COMAnalysis.RayAiming = 1 Then Moji = Moji & "広角" & vbCrLf
        ' The telecentric line appears only when IncidentTelecen is nonzero; the value 1 prints
        ' ON.
        If COMAnalysis.IncidentTelecen <> 0 Then
            a = "入射光テレセントリックの指定："
            Moji = Moji & a
            If COMAnalysis.IncidentTelecen = 0 Then Moji = Moji & "OFF" & vbCrLf
            If COMAnalysis.IncidentTelecen = 1 Then Moji = Moji & "ON" & vbCrLf
        End If
        a = "入射光の開口比率指定："
        Moji = Moji & a
        ' AplanaticAiming, like RayAiming, has text only for 0 and 1.
        If COMAnalysis.AplanaticAiming = 0 Then Moji = Moji & "光線の瞳座標基準" & vbCrLf
        If COMAnalysis.AplanaticAiming = 1 Then Moji = Moji & "光線の方向基準" & vbCrLf
        ' IRefSphereImgPos 0, 1 and 2 map to exit pupil, last lens surface and infinity. The line
        ' break is appended whatever the value.
        a = "像側参照球面位置の指定："
        Moji = Moji & a
        If COMAnalysis.IRefSphereImgPos = 0 Then Moji = Moji & "射出瞳位置"
        If COMAnalysis.IRefSphereImgPos = 1 Then Moji = Moji & "レンズ最終面"
        If COMAnalysis.IRefSphereImgPos = 2 Then Moji = Moji & "無限遠"
        Moji = Moji & vbCrLf

        ' Graph scales are printed only when DevelopMode is nonzero.
        If COMAnalysis.DevelopMode = 0 Then
            GoTo L200
        End If

        Moji = Moji & vbCrLf & vbCrLf & "  ***** グラフ　スケール *****" & vbCrLf
        a = "  球面収差            "
        Moji = Moji & vbCrLf & a
        a = "非点収差             "
        Moji = Moji & a
        a = "%歪曲収差            "
        Moji = Moji & a
        a = "倍率色収差           "
        Moji = Moji & a & vbCrLf
        ' Here the small-value test is strict (< 0.00001) and the exponent form keeps six
        ' decimals. RSet right-aligns into 16 or 22 characters and keeps only the leftmost
        ' characters of longer text: 0.05 becomes 0.050000 with eight leading blanks to fill 16.
        W = COMAnalysis.SAscaleV
        If System.Math.Abs(W) = 0 Then
            a = W.ToString("0.000000")
        Else
            If System.Math.Abs(W) >= 100000 Or System.Math.Abs(W) < 0.00001 Then
                a = W.ToString("0.000000E+00")
            Else
                a = W.ToString("#####0.000000")
            End If
        End If
        a = RSet(a, 16)
        Moji = Moji & a

        W = COMAnalysis.ASTscaleV
        If System.Math.Abs(W) = 0 Then
            a = W.ToString("0.000000")
        Else
            If System.Math.Abs(W) >= 100000 Or System.Math.Abs(W) < 0.00001 Then
                a = W.ToString("0.000000E+00")
            Else
                a = W.ToString("#####0.000000")
            End If
        End If
        a = RSet(a, 22)
        Moji = Moji & a

        W = COMAnalysis.DISscaleV
        If System.Math.Abs(W) = 0 Then
            a = W.ToString("0.000000")
        Else
            If System.Math.Abs(W) >= 100000 Or System.Math.Abs(W) < 0.00001 Then
                a = W.ToString("0.000000E+00")
            Else
                a = W.ToString("#####0.000000")
            End If
        End If
        a = RSet(a, 22)
        Moji = Moji & a

        W = COMAnalysis.COLscaleV
        If System.Math.Abs(W) = 0 Then
            a = W.ToString("0.000000")
        Else
            If System.Math.Abs(W) >= 100000 Or System.Math.Abs(W) < 0.00001 Then
                a = W.ToString("0.000000E+00")
            Else
                a = W.ToString("#####0.000000")
            End If
        End If
        a = RSet(a, 22)
        Moji = Moji & a & vbCrLf

        a = "  横収差       "
        Moji = Moji & vbCrLf & a
        a = "       スポット半径サイズ "
        Moji = Moji & a
        a = "  複数スポット図のデフォーカスステップ間隔"
        Moji = Moji & a & vbCrLf
        W = COMAnalysis.COMscaleV
        If System.Math.Abs(W) = 0 Then
            a = W.ToString("0.000000")
        Else
            If System.Math.Abs(W) >= 100000 Or System.Math.Abs(W) < 0.00001 Then
                a = W.ToString("0.000000E+00")
            Else
                a = W.ToString("#####0.000000")
            End If
        End If
        a = RSet(a, 16)
        Moji = Moji & a

        W = COMAnalysis.SpdPlotScale
        If System.Math.Abs(W) = 0 Then
            a = W.ToString("0.000000")
        Else
            If System.Math.Abs(W) >= 100000 Or System.Math.Abs(W) < 0.00001 Then
                a = W.ToString("0.000000E+00")
            Else
                a = W.ToString("#####0.000000")
            End If
        End If
        a = RSet(a, 22)
        Moji = Moji & a

        ' The defocus step for the multiple spot diagram comes from NMinterface rather than
        ' COMAnalysis.
        W = NMinterface.SPDstepV
        If System.Math.Abs(W) = 0 Then
            a = W.ToString("0.000000")
        Else
            If System.Math.Abs(W) >= 100000 Or System.Math.Abs(W) < 0.00001 Then
                a = W.ToString("0.000000E+00")
            Else
                a = W.ToString("#####0.000000")
            End If
        End If
        a = RSet(a, 22)
        Moji = Moji & a & vbCrLf

        a = "  MTF Max Frequency  "
        Moji = Moji & vbCrLf & a
        a = " MTF Frequency Iterval"
        Moji = Moji & a & vbCrLf

        ' The MTF values use the same format and widths as the rows above: 16 characters for the
        ' first column, 22 for the second.
        W = COMAnalysis.MTFfrqMax
        If System.Math.Abs(W) = 0 Then
            a = W.ToString("0.000000")
        Else
            If System.Math.Abs(W) >= 100000 Or System.Math.Abs(W) < 0.00001 Then
                a = W.ToString("0.000000E+00")
            Else
                a = W.ToString("#####0.000000")
            End If
        End If
        a = RSet(a, 16)
        Moji = Moji & a

        W = COMAnalysis.MTFfrqInterval
        If System.Math.Abs(W) = 0 Then
            a = W.ToString("0.000000")
        Else
            If System.Math.Abs(W) >= 100000 Or System.Math.Abs(W) < 0.00001 Then
                a = W.ToString("0.000000E+00")
            Else
                a = W.ToString("#####0.000000")
            End If
        End If
        a = RSet(a, 22)
        Moji = Moji & a & vbCrLf


L200:

        ' With WindowOutFlag 0 the clipboard is cleared, then given the text. The cursor is
        ' restored before the modal MsgBox, so LensListOut runs only after the user closes the
        ' message.
        If WindowOutFlag = 0 Then

            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(Moji)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' Language must be exactly ENG for the English message; any other value gives
            ' Japanese.
            If COMAnalysis.Language = "ENG" Then
                b = "Copied to clipboard." & vbCrLf
            Else
                b = "クリップボードに表示内容をコピーしました。" & vbCrLf
            End If

            MsgBox(b, , DEFINI.AppName)

            LensListOut()

        End If

        ' For any other WindowOutFlag the caller only receives the text through Moji.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Return
' On the error path the partly built Moji stays with the caller, and nothing is copied or shown.
ErrorHandler:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
	End Sub
End Class
