' Writes the amplitude, wavefront and point-spread grids to text files and runs a fixed FFT test
' case. MatrixOut_Before, MatrixOut_Array and MatrixOut_After each do the same steps. They open
' file number 9 under DEFINI.SavePath, write DEFINI.LensHeadder and a label, write one text line
' per grid row, and close the file. Any error jumps to a handler that closes the file and restores
' the cursor without reporting anything. The three share file number 9 and close it before
' returning, so they must run one at a time. FFTtest builds a 16 by 16 square aperture, transforms
' it with FFTs.FFT2D, centres the squared result into ComAnalysis.PointSpread and flattens it into
' the DEFINI data arrays.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Friend Class RayEval1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes IntensityBefore.txt as two character maps, AmpMap then WaveMap, each NFFTgrid by
    ''' NFFTgrid, with every cell two characters wide.
    ''' </summary>
    Private Sub MatrixOut_Before()

        On Error GoTo ErrHand2
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Output mode creates the file or overwrites an existing one.
        FileOpen(9, DEFINI.SavePath & "\IntensityBefore.txt", OpenMode.Output)
        Dim s1 As String = DEFINI.LensHeadder
        Dim s2 As String = s1 & vbCrLf & "FFT実行前のAmpMap"
        PrintLine(9, s2)
        Dim m, n, o As Short
        Dim PointMax As Object
        For m = 1 To ComAnalysis.NFFTgrid
            n = m
            ' The row index is formatted, then right-aligned in five characters, so row 7 prints
            ' as "m=    7".
            s1 = "m=" & VB6.Format(VB6.Format(n, "##0"), "@@@@@")
            Print(9, s1)
            For o = 1 To ComAnalysis.NFFTgrid
                ' n is Short, so each AmpMap value is converted to a whole number before it is
                ' formatted into a two-character cell.
                n = AmpMap(m, o)
                s1 = VB6.Format(n, "#0")
                s1 = VB6.Format(s1, "@@")
                ' Only the last column uses PrintLine, so each grid row ends up as exactly one
                ' text line.
                If o = ComAnalysis.NFFTgrid Then
                    PrintLine(9, s1)
                Else
                    Print(9, s1)
                End If
            Next o
        Next m
        s1 = DEFINI.LensHeadder
        s2 = s1 & vbCrLf & "FFT実行前のWaveMap"
        PrintLine(9, s2)
        ' The sample one past NFFTgrid2 in both directions is the reference, and every WaveMap
        ' value is divided by it.
        PointMax = WaveMap(ComAnalysis.NFFTgrid2 + 1, ComAnalysis.NFFTgrid2 + 1)
        Dim Temp As Double
        For m = 1 To ComAnalysis.NFFTgrid
            n = m
            s1 = "m=" & VB6.Format(VB6.Format(n, "##0"), "@@@@@")
            Print(9, s1)
            For o = 1 To ComAnalysis.NFFTgrid
                Temp = WaveMap(m, o) / PointMax
                ' A ratio whose magnitude is 9 or more prints as 9; otherwise Int rounds down. So
                ' 2.7 prints 2 and -0.3 prints -1, and each still fits the two-character cell.
                If Math.Abs(Temp) >= 9 Then
                    n = 9
                Else
                    n = Int(Temp)
                End If
                s1 = VB6.Format(n, "#0")
                s1 = VB6.Format(s1, "@@")
                If o = ComAnalysis.NFFTgrid Then
                    PrintLine(9, s1)
                Else
                    Print(9, s1)
                End If
            Next o
        Next m
        FileClose(9)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' The file is closed and the cursor restored even on failure, and the error is swallowed.
ErrHand2:
        FileClose(9)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub

    End Sub


    ''' <summary>
    ''' ArrayID picks both the array and the file name ArrayID.txt. An ID with no matching Case
    ''' still creates the file, but leaves it empty with no header.
    ''' </summary>
    Private Sub MatrixOut_Array(ByRef ArrayID As String)
        Dim s1, s2, w1 As String
        Dim mi, nj As Short
        Dim wx As Double

        On Error GoTo ErrHand2
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        FileOpen(9, DEFINI.SavePath & "\" & ArrayID & ".txt", OpenMode.Output)
        s1 = DEFINI.LensHeadder
        Select Case ArrayID
            Case "PSF0"
                w1 = s1 & vbCrLf & "PointSpread()行列 OTF向け実行前"
                PrintLine(9, w1)
                For mi = 1 To ComAnalysis.NimgGrid
                    nj = mi
                    w1 = "m=" & VB6.Format(VB6.Format(nj, "0"), "@@@")
                    ' PSF0 writes NimgGrid2 columns, whereas PSF writes a square NimgGrid grid.
                    For nj = 1 To ComAnalysis.NimgGrid2
                        wx = ComAnalysis.PointSpread(mi, nj)
                        ' Scientific format then right-aligned in 8 characters. For example,
                        ' 0.000123 becomes " 1.2E-04", and with the two-space separator each
                        ' column is 10 characters wide.
                        s2 = VB6.Format(wx, "0.0E+00")
                        s2 = VB6.Format(s2, "@@@@@@@@")
                        w1 = w1 & "  " & s2
                    Next nj
                    PrintLine(9, w1)
                Next mi

            Case "PSF"
                w1 = s1 & vbCrLf & "PointSpread()行列 OTF向け実行前"
                PrintLine(9, w1)
                ' This 14-character label matches the row prefix ("m=" plus 3 digits plus a 9-wide
                ' Y coordinate). The 10-wide X coordinates therefore sit above the 10-wide value
                ' columns.
                w1 = "   n =        "
                For mi = 1 To ComAnalysis.NimgGrid
                    ' The column header carries the WorkX coordinates, and each row is prefixed
                    ' with its WorkY coordinate, so values can be read against position.
                    w1 = w1 & VB.Strings.RSet(WorkX(mi).ToString("0.0E+00"), 10)
                Next mi
                PrintLine(9, w1)
                For mi = 1 To ComAnalysis.NimgGrid
                    nj = mi
                    w1 = "m=" & VB6.Format(VB6.Format(nj, "0"), "@@@") &
                          VB.Strings.RSet(WorkY(mi).ToString("0.0E+00"), 9)
                    For nj = 1 To ComAnalysis.NimgGrid
                        wx = ComAnalysis.PointSpread(mi, nj)
                        s2 = VB6.Format(wx, "0.0E+00")
                        s2 = VB6.Format(s2, "@@@@@@@@")
                        w1 = w1 & "  " & s2
                    Next nj
                    PrintLine(9, w1)
                Next mi
            Case "PoinrSpreadTemp"
                w1 = s1 & vbCrLf & "PoinrSpreadTemp()行列 OTF向け実行前"
                PrintLine(9, w1)
                w1 = "   n =        "
                For mi = 1 To ComAnalysis.NimgGrid
                    w1 = w1 & VB.Strings.RSet(WorkX(mi).ToString("0.0E+00"), 10)
                Next mi
                PrintLine(9, w1)
                For mi = 1 To ComAnalysis.NimgGrid
                    nj = mi
                    w1 = "m=" & VB6.Format(VB6.Format(nj, "0"), "@@@") &
                          VB.Strings.RSet(WorkY(mi).ToString("0.0E+00"), 9)
                    For nj = 1 To ComAnalysis.NimgGrid
                        wx = ComAnalysis.PointSpreadTemp(mi, nj)
                        s2 = VB6.Format(wx, "0.0E+00")
                        s2 = VB6.Format(s2, "@@@@@@@@")
                        w1 = w1 & "  " & s2
                    Next nj
                    PrintLine(9, w1)
                Next mi

            Case "WaveMap0"
                w1 = s1 & vbCrLf & "WaveMap行列 PSF向け実行前"
                PrintLine(9, w1)
                For mi = 1 To ComAnalysis.NFFTgrid
                    nj = mi
                    w1 = "m=" & VB6.Format(VB6.Format(nj, "0"), "@@@")
                    ' WaveMap0 writes NFFTgrid2 columns per row; the WaveMap case below writes the
                    ' full NFFTgrid.
                    For nj = 1 To ComAnalysis.NFFTgrid2
                        wx = WaveMap(mi, nj)
                        s2 = VB6.Format(wx, "0.0E+00")
                        s2 = VB6.Format(s2, "@@@@@@@@")
                        w1 = w1 & "  " & s2
                    Next nj
                    PrintLine(9, w1)
                Next mi

            Case "WaveMap"
                w1 = s1 & vbCrLf & "WaveMap行列 PSF向け実行前"
                PrintLine(9, w1)
                For mi = 1 To ComAnalysis.NFFTgrid
                    nj = mi
                    w1 = "m=" & VB6.Format(VB6.Format(nj, "0"), "@@@")
                    For nj = 1 To ComAnalysis.NFFTgrid
                        wx = WaveMap(mi, nj)
                        s2 = VB6.Format(wx, "0.0E+00")
                        s2 = VB6.Format(s2, "@@@@@@@@")
                        w1 = w1 & "  " & s2
                    Next nj
                    PrintLine(9, w1)
                Next mi

            Case "WaveMapTemp"
                w1 = s1 & vbCrLf & "WaveMapTemp行列 PSF向け実行前"
                PrintLine(9, w1)
                For mi = 1 To ComAnalysis.NFFTgrid
                    nj = mi
                    w1 = "m=" & VB6.Format(VB6.Format(nj, "0"), "@@@")
                    For nj = 1 To ComAnalysis.NFFTgrid
                        wx = WaveMapTemp(mi, nj)
                        s2 = VB6.Format(wx, "0.0E+00")
                        s2 = VB6.Format(s2, "@@@@@@@@")
                        w1 = w1 & "  " & s2
                    Next nj
                    PrintLine(9, w1)
                Next mi

            Case "AmpMap"
                w1 = s1 & vbCrLf & "AmpMap行列 PSF向け実行前"
                PrintLine(9, w1)
                For mi = 1 To ComAnalysis.NFFTgrid
                    nj = mi
                    w1 = "m=" & VB6.Format(VB6.Format(nj, "0"), "@@@")
                    For nj = 1 To ComAnalysis.NFFTgrid
                        wx = AmpMap(mi, nj)
                        s2 = VB6.Format(wx, "0.0E+00")
                        s2 = VB6.Format(s2, "@@@@@@@@")
                        w1 = w1 & "  " & s2
                    Next nj
                    PrintLine(9, w1)
                Next mi

        End Select
        ' Reached after any Case, or none; the file is always closed here or in the handler.
        FileClose(9)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrHand2:
        FileClose(9)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub

    End Sub


    ''' <summary>
    ''' Writes IntensityAfter.txt as a single character map of PointSpread, scaled the same way as
    ''' the WaveMap map in MatrixOut_Before.
    ''' </summary>
    Private Sub MatrixOut_After()

        On Error GoTo ErrHand2
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        FileOpen(9, DEFINI.SavePath & "\IntensityAfter.txt", OpenMode.Output)
        Dim s1, s2 As String
        Dim m, n, o As Short
        Dim w As Double
        Dim PointAverage As Double
        ' The PointTemp sample one past NFFTgrid2 in both directions is the divisor for every
        ' PointSpread cell.
        PointAverage = ComAnalysis.PointTemp(ComAnalysis.NFFTgrid2 + 1, ComAnalysis.NFFTgrid2 + 1)
        s1 = DEFINI.LensHeadder
        s2 = s1 & vbCrLf & "FFT実行後のPointSpread"
        PrintLine(9, s2)
        For m = 1 To ComAnalysis.NFFTgrid
            n = m
            s1 = "m=" & VB6.Format(VB6.Format(n, "##0"), "@@@@@")
            Print(9, s1)
            For o = 1 To ComAnalysis.NFFTgrid
                w = ComAnalysis.PointSpread(m, o) / PointAverage
                ' Cells are capped at 9 and floored with Int. A ratio of 0.5 prints 0, and 12
                ' prints 9.
                If Math.Abs(w) >= 9 Then
                    n = 9
                Else
                    n = Int(w)
                End If
                s1 = VB6.Format(n, "#0")
                s1 = VB6.Format(s1, "@@")
                If o = ComAnalysis.NFFTgrid Then
                    PrintLine(9, s1)
                Else
                    Print(9, s1)
                End If
            Next o
        Next m
        FileClose(9)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrHand2:
        FileClose(9)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub

    End Sub


    ''' <summary>
    ''' Fills a 16 by 16 test aperture, transforms it, and loads the resulting centred intensity
    ''' into the DEFINI arrays as 256 points.
    ''' </summary>
    Private Sub FFTtest()

        Dim iX, iY As Short
        Dim xx, yy As Double
        Dim pai As Double = 3.14159265358979
        Dim iside As Short
        Dim mm, nn As Short
        Dim NSecOrg As Short
        ' Sets the shared ComAnalysis.NpupilDev to 16 for the rest of the program, not only for
        ' this test.
        ComAnalysis.NpupilDev = 16
        Dim NFFt As Integer
        NFFt = ComAnalysis.NpupilDev * 2
        ' Arrays are sized to 16 and used from index 1 to 16.
        ReDim WorkX(ComAnalysis.NpupilDev), WorkY(ComAnalysis.NpupilDev)
        ReDim WaveMap(ComAnalysis.NpupilDev, ComAnalysis.NpupilDev)
        ReDim AmpMap(ComAnalysis.NpupilDev, ComAnalysis.NpupilDev)
        ReDim ComAnalysis.PointTemp(NFFt, ComAnalysis.NpupilDev)
        ReDim ComAnalysis.PointSpread(ComAnalysis.NpupilDev, ComAnalysis.NpupilDev)

        iside = ComAnalysis.NpupilDev
        For iX = 1 To ComAnalysis.NpupilDev
            ' Maps indices 1..16 onto cell centres from -0.9375 to 0.9375. For example, iX = 7
            ' gives 2*(7-8-0.5)/16 = -0.1875. yy runs the other way, so iY = 1 is +0.9375.
            xx = 2.0 * (iX - iside / 2.0 - 0.5) / iside
            WorkX(iX) = xx
            For iY = 1 To ComAnalysis.NpupilDev
                yy = 2.0 * (iside / 2.0 - iY + 0.5) / iside
                WorkY(iY) = yy
                AmpMap(iX, iY) = 0.0
                WaveMap(iX, iY) = 0.0
                ' Only indices 7 to 10 satisfy |coordinate| < 0.25 (index 6 gives -0.3125). The
                ' aperture is therefore a 4 by 4 block of ones in the middle.
                If Math.Abs(xx) < 0.25 And Math.Abs(yy) < 0.25 Then
                    WaveMap(iX, iY) = 1.0
                    AmpMap(iX, iY) = 1.0
                End If
            Next
        Next

        For iX = 1 To ComAnalysis.NpupilDev
            xx = 2.0 * (iX - iside / 2.0 - 0.5) / iside
            WorkX(iX) = xx
        Next
        For iY = 1 To ComAnalysis.NpupilDev
            yy = 2.0 * (iside / 2.0 - iY + 0.5) / iside
            WorkY(iY) = yy
        Next

        ' The returned array replaces the one sized above.
        ComAnalysis.PointTemp = FFTs.FFT2D(WaveMap, AmpMap)

        For mm = 1 To ComAnalysis.NpupilDev
            For nn = 1 To ComAnalysis.NpupilDev
                ' The result holds two blocks of NpupilDev rows. Row mm and row NpupilDev+mm are
                ' squared and summed, and the sum overwrites the first block.
                ComAnalysis.PointTemp(mm, nn) = Math.Pow(ComAnalysis.PointTemp(mm, nn), 2.0) + Math.Pow(ComAnalysis.PointTemp(ComAnalysis.NpupilDev + mm, nn), 2.0)
            Next
        Next

        NSecOrg = ComAnalysis.NpupilDev
        For mm = 1 To ComAnalysis.NpupilDev
            For nn = 1 To ComAnalysis.NpupilDev
                ' Rotates both axes by half the grid. mm = 1 reads index (8 Mod 16)+1 = 9, and mm
                ' = 9 reads index 1, so PointSpread(9, 9) takes the PointTemp(1, 1) sample.
                ComAnalysis.PointSpread(mm, nn) = ComAnalysis.PointTemp(((mm + NSecOrg / 2 - 1) Mod NSecOrg) + 1, ((nn + NSecOrg / 2 - 1) Mod NSecOrg) + 1)
            Next
        Next

        For mm = 1 To ComAnalysis.NpupilDev
            For nn = 1 To ComAnalysis.NpupilDev
            Next
        Next

        ' Both values are derived from ComAnalysis.IntensityPatch: one sixteenth of it and half of
        ' it.
        ComAnalysis.PatchDel = ComAnalysis.IntensityPatch / ComAnalysis.NpupilDev
        ComAnalysis.PatchHalfInt = ComAnalysis.IntensityPatch / 2.0
        Dim Ktr As Short = 0
        ' Flattens the grid row by row, with nn varying fastest, so Ktr = (mm-1)*16 + nn. For
        ' example, mm = 2, nn = 3 gives 19.
        For mm = 1 To ComAnalysis.NpupilDev
            For nn = 1 To ComAnalysis.NpupilDev
                Ktr = Ktr + 1
                If Ktr > 65536 Then
                    If ComAnalysis.Language = "ENG" Then
                        MsgBox("Nbr Of Aperture Division exceeds the limit.")
                    Else
                        MsgBox("瞳分割数が制限を超えます")
                    End If
                    Exit Sub
                End If
                ' Xdata takes the column coordinate, Xdatb the row coordinate and Ydata the
                ' intensity; YFdata is cleared to 0.
                DEFINI.Xdata(Ktr) = WorkX(nn)
                DEFINI.Xdatb(Ktr) = WorkY(mm)
                DEFINI.Ydata(Ktr) = ComAnalysis.PointSpread(mm, nn)
                DEFINI.YFdata(Ktr) = 0
            Next
        Next
        ' Marks points 1 through NOBS (here 256) as the active data range.
        DEFINI.NOBS = Ktr
        DEFINI.NDPstat = 1
        DEFINI.NDPend = DEFINI.NOBS

    End Sub

End Class
