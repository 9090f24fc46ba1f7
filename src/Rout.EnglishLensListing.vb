' Builds a plain-text English listing of the current lens prescription and either copies it to the
' clipboard or hands it back for drawing on the form. The data comes from shared state in DEFINI,
' ComAnalysis and NMinterface. LensListClip_English writes fixed-width sections in order: surface
' data, refractive indices, pickups, solves, obstructions, aspherics, decenters, evaluation
' conditions and, in develop mode, graphic scales. With flag 0 it copies the text, shows a message
' and calls LensListOut. LensListOut sizes the DrawP panel, calls the builder again with flag 1 so
' only text is produced, and draws that text.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class Rout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moji is both the output and the working buffer; it is overwritten from the start, so
    ''' whatever the caller passed in is lost. WindowOutFlag 0 means copy to the clipboard and then
    ''' show the listing on screen. Any other value only fills Moji, which is how LensListOut uses
    ''' it.
    ''' </summary>
    Private Sub LensListClip_English(ByRef Moji As String, ByRef WindowOutFlag As Integer)

        ' Any runtime error jumps to the handler, which restores the cursor and returns quietly;
        ' because Moji is ByRef, the caller then holds the partial listing built up to the failing
        ' step.
        On Error GoTo Err_Renamed

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Resetting Moji here starts every listing with the lens header and a blank line, whatever
        ' the buffer held before.
        Moji = DEFINI.LensHeadder & vbCrLf & vbCrLf

        Dim h As String
        h = "  ***** Surface Data *****"
        Moji = Moji & h & vbCrLf
        h = "   Srf"
        Moji = Moji & h
        h = "        Radius  "
        Moji = Moji & h
        h = "     Thickness  "
        Moji = Moji & h
        h = "         Glass  "
        Moji = Moji & h

        Dim i As Short
        Dim m As String
        Dim s As Short
        Dim t As Short
        Dim u As Short
        Dim j As Double

        Dim Nwave_Renamed As Short
        ' When two or more wavelengths exist, the surface table shows only the first index column
        ' (N1); the full set of indices is printed in the separate Refractive Index section
        ' further down. With Nwave of 0 no index column is written at all.
        Nwave_Renamed = DEFINI.Nwave
        If DEFINI.Nwave >= 2 Then
            Nwave_Renamed = 1
        End If

        ' Header index columns are produced by the same Nwave_Renamed loop as the row values, so
        ' the header and the data columns stay in step.
        For u = 1 To Nwave_Renamed
            h = "      N" & String.Format("{0,1:0}", u) & "   "
            Moji = Moji & h
        Next u
        ' The Abbe heading, like the Abbe value in each row, needs at least three wavelengths
        ' because the number is computed from N1, N2 and N3.
        If DEFINI.Nwave >= 3 Then
            h = "  Abbe Nbr"
            Moji = Moji & h
        End If
        h = "  Aperture"
        Moji = Moji & h
        h = "       Add Data"
        Moji = Moji & h & vbCrLf

        ' Rows run from surface 0 through Msurf inclusive, so the table has Msurf + 1 lines.
        For i = 0 To DEFINI.Msurf
            h = String.Format("{0,6:0}", i)
            Moji = Moji & h
            j = DEFINI.Rd(i)
            ' Radius formatting: zero prints in fixed form, while magnitudes of 99999.99999 or
            ' more, or 0.00001 or less, switch to three-decimal scientific form, all right-aligned
            ' in 14 columns. For example 25.4 gives "     25.400000" and 1E-06 gives "
            ' 1.000E-06", so very large radii stay inside the column.
            If j = 0 Then
                h = String.Format("{0,14:0.000000}", j)
            ElseIf System.Math.Abs(j) >= 99999.99999 Or System.Math.Abs(j) <= 0.00001 Then
                h = String.Format("{0,14:0.000E+00}", j)
            Else
                h = String.Format("{0,14:0.000000}", j)
            End If
            ' A solve marker " S" takes priority over a pickup marker " P"; when neither applies,
            ' two spaces are appended so every radius cell is 16 characters wide and later columns
            ' line up.
            If ComAnalysis.iSolvCv(i) <> 0 Then
                h = h & " S"
            ElseIf ComAnalysis.PickCoef(i, 1) <> 0 Then
                h = h & " P"
            Else
                h = h & "  "
            End If
            Moji = Moji & h

            ' Thickness uses the same thresholds and width as radius, with its own solve flag
            ' (iSolvTh) and pickup slot 2 deciding the suffix.
            j = DEFINI.Th(i)
            If j = 0 Then
                h = String.Format("{0,14:0.000000}", j)
            ElseIf System.Math.Abs(j) >= 99999.99999 Or System.Math.Abs(j) <= 0.00001 Then
                h = String.Format("{0,14:0.000E+00}", j)
            Else
                h = String.Format("{0,14:0.000000}", j)
            End If
            If ComAnalysis.iSolvTh(i) <> 0 Then
                h = h & " S"
            ElseIf ComAnalysis.PickCoef(i, 2) <> 0 Then
                h = h & " P"
            Else
                h = h & "  "
            End If
            Moji = Moji & h

            m = DEFINI.GLname(i)
            ' s_pointer is set to 0 before each nextString call on the glass name, which sets h to
            ' the text shown in the Glass column.
            s_pointer = 0
            ComAnalysis.nextString(m, h)

            h = String.Format("{0,14}", h)
            ' Pickup slot 3 marks the index pickup; it sits beside the glass name because that
            ' column stands for the medium.
            If ComAnalysis.PickCoef(i, 3) <> 0 Then
                h = h & " P"
            Else
                h = h & "  "
            End If
            Moji = Moji & h

            For u = 1 To Nwave_Renamed
                ' The absolute value is printed, so the sign of a stored index does not appear.
                ' The narrower 11-column cell switches to scientific form at 1000 and 0.001 rather
                ' than the radius thresholds.
                j = System.Math.Abs(DEFINI.Rn(i, u))
                If j = 0 Then
                    h = String.Format("{0,11:0.000000}", j)
                ElseIf System.Math.Abs(j) >= 1000 Or System.Math.Abs(j) <= 0.001 Then
                    h = String.Format("{0,11:0.000E+00}", j)
                Else
                    h = String.Format("{0,11:0.000000}", j)
                End If
                Moji = Moji & h
            Next u
            If DEFINI.Nwave >= 3 Then
                j = 0
                ' Abbe number is (|N1| - 1) / (|N2| - |N3|), computed only when N2 and N3 differ.
                ' For example, N1 = 1.5168, N2 = 1.52238 and N3 = 1.51432 give 0.5168 / 0.00806,
                ' about 64.12. Air with all indices equal to 1 skips the division and stays 0.
                If DEFINI.Rn(i, 2) <> DEFINI.Rn(i, 3) Then
                    j = (System.Math.Abs(DEFINI.Rn(i, 1)) - 1) / (System.Math.Abs(DEFINI.Rn(i, 2)) - System.Math.Abs(DEFINI.Rn(i, 3)))
                End If
                ' A zero result, from equal N2 and N3 or from N1 = 1, prints a dash instead of a
                ' number so air gaps do not show a meaningless 0.00.
                If j = 0 Then
                    h = "    -     "
                ElseIf System.Math.Abs(j) >= 1000 Or System.Math.Abs(j) <= 0.001 Then
                    h = String.Format("{0,10:0.00E+00}", j)
                Else
                    h = String.Format("{0,10:0.00}", j)
                End If
                Moji = Moji & h
            End If
            ' Aperture values use the 1000 / 0.001 thresholds in a 10-column cell.
            j = DEFINI.Clap(i)
            If j = 0 Then
                h = String.Format("{0,10:0.000}", j)
            ElseIf System.Math.Abs(j) >= 1000 Or System.Math.Abs(j) <= 0.001 Then
                h = String.Format("{0,10:0.00E+00}", j)
            Else
                h = String.Format("{0,10:0.000}", j)
            End If
            Moji = Moji & h
            '
            h = " " & DEFINI.CAcom(i)
            h = String.Format("{0,4}", h)
            Moji = Moji & h
            '
            If DEFINI.COBS(i) <> 0 Then
                h = "    Obs"
                h = String.Format("{0,5}", h)
                Moji = Moji & h
            End If
            If DEFINI.Conic(i) <> 0 Or DEFINI.IASPV(i) = 1 Then
                h = "    Asp"
                h = String.Format("{0,5}", h)
                Moji = Moji & h
            End If
            If DEFINI.ITILT(i) <> 0 Then
                h = "   Dec "
                h = String.Format("{0,5}", h)
                Moji = Moji & h
            End If
            Moji = Moji & vbCrLf

            '
        Next i

        Moji = Moji & vbCrLf

        ' This section appears only when more than one wavelength is defined; with a single
        ' wavelength the surface table already holds every index.
        If DEFINI.Nwave >= 2 Then
            h = "  ***** Refractive Index *****"
            Moji = Moji & h & vbCrLf
            If DEFINI.Nwave >= 3 Then
                h = "Usually, Abbe Number displayed below assumes that N1, N2, N2 are implicitly "
                h = h + vbCrLf + "refractive Index of d-line, F-line, C-line respectively. For the case that "
                h = h + vbCrLf + "the 1st wavelength is 0.546074 micron, e-line, F'-line, C'-line are assumed."
                Moji = Moji & h & vbCrLf & vbCrLf
            End If
            h = "   Srf"
            Moji = Moji & h
            h = "           Glass"
            Moji = Moji & h
            ' Unlike the surface table, this header and its rows loop over every wavelength, one
            ' 16-column cell each after the 6-wide surface and 16-wide glass columns.
            For u = 1 To DEFINI.Nwave
                h = "         N" & String.Format("{0,1:0}", u) & "     "
                h = String.Format("{0,13}", h)
                Moji = Moji & h
            Next u
            If DEFINI.Nwave >= 3 Then
                h = "  Abbe Nbr"
                h = String.Format("{0,13}", h)
                Moji = Moji & h
            End If
            Moji = Moji & vbCrLf

            For i = 0 To DEFINI.Msurf
                h = String.Format("{0,6:0}", i)
                Moji = Moji & h
                m = DEFINI.GLname(i)
                s_pointer = 0
                ComAnalysis.nextString(m, h)
                h = String.Format("{0,16}", h)
                Moji = Moji & h
                For u = 1 To DEFINI.Nwave
                    j = System.Math.Abs(DEFINI.Rn(i, u))
                    If j = 0 Then
                        h = String.Format("{0,16:0.000000}", j)
                    ElseIf System.Math.Abs(j) >= 99999.99999 Or System.Math.Abs(j) <= 0.00001 Then
                        h = String.Format("{0,16:0.000E+00}", j)
                    Else
                        h = String.Format("{0,16:0.000000}", j)
                    End If
                    Moji = Moji & h
                Next u
                If DEFINI.Nwave >= 3 Then
                    j = 0
                    If DEFINI.Rn(i, 2) <> DEFINI.Rn(i, 3) Then
                        j = (System.Math.Abs(DEFINI.Rn(i, 1)) - 1) / (System.Math.Abs(DEFINI.Rn(i, 2)) - System.Math.Abs(DEFINI.Rn(i, 3)))
                    End If
                    ' Zero Abbe again prints as a dash, here padded to the 16-column width used by
                    ' this table.
                    If j = 0 Then
                        h = "        -       "
                    ElseIf System.Math.Abs(j) >= 99999.99999 Or System.Math.Abs(j) <= 0.00001 Then
                        h = String.Format("{0,16:0.00E+00}", j)
                    Else
                        h = String.Format("{0,16:0.000000}", j)
                    End If
                    Moji = Moji & h
                End If
                Moji = Moji & vbCrLf
            Next i
            Moji = Moji & vbCrLf
        End If

        '
        s = 0
        ' Only surfaces 2 through Msurf - 1 are scanned for pickups. The flag s makes the section
        ' heading appear once, just before the first surface that has any nonzero pickup
        ' coefficient, and not at all if none does.
        For i = 2 To DEFINI.Msurf - 1
            If ComAnalysis.PickCoef(i, 1) <> 0 Or ComAnalysis.PickCoef(i, 2) <> 0 Or ComAnalysis.PickCoef(i, 3) <> 0 Then
                If s = 0 Then
                    h = "  ***** Pickup Option *****"
                    Moji = Moji & h & vbCrLf
                    h = "   Srf"
                    Moji = Moji & h & "  (Item, +/-, Ref Srf）" & vbCrLf
                    s = 1
                End If
                h = String.Format("{0,5:0}", i)
                Moji = Moji & h
                For t = 1 To 3
                    If t = 1 Then
                        h = "   (Radius, "
                    End If
                    If t = 2 Then
                        h = "   (Thickness, "
                    End If
                    If t = 3 Then
                        h = "   (Ref Index, "
                    End If
                    ' Each of the three items (radius, thickness, index) is listed only when its
                    ' coefficient is nonzero. Only the sign of the coefficient is shown, as +1 or
                    ' -1.
                    If ComAnalysis.PickCoef(i, t) <> 0 Then
                        Moji = Moji & h
                        If ComAnalysis.PickCoef(i, t) > 0 Then
                            h = " +1,"
                        End If
                        If ComAnalysis.PickCoef(i, t) < 0 Then
                            h = " -1,"
                        End If
                        Moji = Moji & h
                        ' The reference surface is zero-padded to two digits, so a pickup from
                        ' surface 5 reads " 05)". A full entry looks like "    4   (Radius,  +1,
                        ' 05)".
                        h = " " & String.Format("{0,2:00}", ComAnalysis.PickRefSurf(i, t)) & ")"
                        Moji = Moji & h
                    End If
                Next t
                Moji = Moji & vbCrLf
            End If
        Next i
        Moji = Moji & vbCrLf

        s = 0
        ' Solves are scanned from surface 1 through Msurf - 1. A surface can produce both a radius
        ' line and a thickness line, and the heading is written once, before the first solved
        ' surface.
        For i = 1 To DEFINI.Msurf - 1

            If ComAnalysis.iSolvCv(i) <> 0 Or ComAnalysis.iSolvTh(i) <> 0 Then
                If s = 0 Then
                    h = "  ***** Solve Option *****" & vbCrLf
                    Moji = Moji & h
                    Moji = Moji & "   Srf" & vbCrLf
                    s = 1
                End If

                If ComAnalysis.iSolvCv(i) <> 0 Then
                    h = String.Format("{0,5:0}", i)
                    Moji = Moji & h
                    h = " Radius is solved so that U of paraxial marginal ray is "
                    Moji = Moji & h
                    ' Solve targets are printed without padding, switching to scientific form at
                    ' 100000 and 0.00001, and are followed by a full stop so each line reads as a
                    ' sentence.
                    j = ComAnalysis.CvSolV(i)
                    If j = 0 Then
                        h = j.ToString("0.000000")
                    ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) <= 0.00001 Then
                        h = j.ToString("0.000E+00")
                    Else
                        h = j.ToString("0.000000")
                    End If
                    Moji = Moji + h + "." & vbCrLf
                End If
                If ComAnalysis.iSolvTh(i) <> 0 Then
                    h = String.Format("{0,5:0}", i)
                    Moji = Moji & h
                    h = " Thickness is solved so that Y height of paraxial marginal ray is "
                    Moji = Moji & h
                    j = ComAnalysis.ThSolV(i)
                    If j = 0 Then
                        h = j.ToString("0.000000")
                    ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) <= 0.00001 Then
                        h = j.ToString("0.000E+00")
                    Else
                        h = j.ToString("0.000000")
                    End If
                    Moji = Moji & h & " at the next surface." & vbCrLf
                End If
            End If
        Next i

        '
        s = 0
        ' Every surface with a nonzero COBS value gets a row, and that value itself is printed as
        ' the obstruction radius; the blank line and heading come only before the first such row.
        For i = 0 To DEFINI.Msurf
            If DEFINI.COBS(i) <> 0 Then
                If s = 0 Then
                    Moji = Moji & vbCrLf
                    h = "  ***** Obstruction data *****"
                    Moji = Moji & h & vbCrLf
                    h = "   Srf"
                    Moji = Moji & h
                    h = "       Radius"
                    Moji = Moji & h & vbCrLf
                    s = 1
                End If
                h = String.Format("{0,6:0}", i)
                Moji = Moji & h
                j = DEFINI.COBS(i)
                If j = 0 Then
                    h = String.Format("{0,13:0.000000}", j)
                ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) <= 0.00001 Then
                    h = String.Format("{0,13:0.000E+00}", j)
                Else
                    h = String.Format("{0,13:0.000000}", j)
                End If
                Moji = Moji & h & vbCrLf
            End If
        Next i
        'ASPHE
        s = 0
        For i = 0 To DEFINI.Msurf
            ' A surface counts as aspheric when its conic constant is nonzero or IASPV is 1. The
            ' test matches the Asp marker in the surface table.
            If DEFINI.Conic(i) <> 0 Or DEFINI.IASPV(i) = 1 Then
                If s = 0 Then
                    Moji = Moji & vbCrLf
                    h = "  ***** Aspheric Surface Deformation Coefficient *****"
                    Moji = Moji & h & vbCrLf
                    h = "   Srf"
                    Moji = Moji & h
                    h = "    Conic Const"
                    Moji = Moji & h
                    h = "     4th order"
                    Moji = Moji & h
                    h = "       6th order"
                    Moji = Moji & h
                    h = "       8th order"
                    Moji = Moji & h
                    h = "      10th order"
                    Moji = Moji & h & vbCrLf
                    s = 1
                End If
                h = String.Format("{0,5:0}", i)
                Moji = Moji & h
                j = DEFINI.Conic(i)
                ' Conic and the four deformation coefficients are always shown in six-decimal
                ' scientific form, 16 wide. Small high-order terms such as 1.2E-12 stay readable
                ' this way.
                h = String.Format("{0,16:0.000000E+00}", j)
                Moji = Moji & h
                For u = 1 To 4
                    j = DEFINI.ASPV(i, u)
                    h = String.Format("{0,16:0.000000E+00}", j)
                    Moji = Moji & h
                    ' The row ends after the fourth coefficient, the 10th-order term, so each
                    ' aspheric surface takes exactly one line.
                    If u = 4 Then Moji = Moji & vbCrLf
                Next u
            End If
        Next i
        Moji = Moji & vbCrLf

        s = 0
        For i = 0 To DEFINI.Msurf
            ' Decenter rows are written for surfaces whose ITILT is nonzero, which matches the Dec
            ' marker in the surface table.
            If DEFINI.ITILT(i) <> 0 Then
                If s = 0 Then
                    Moji = Moji & vbCrLf
                    h = "  ***** Decenter Data *****"
                    Moji = Moji & h & vbCrLf
                    h = "   Srf"
                    Moji = Moji & h
                    h = "      Y-Decenter"
                    Moji = Moji & h
                    h = "      X-Decenter"
                    Moji = Moji & h
                    h = "      Alpha-Tilt"
                    Moji = Moji & h
                    h = "       Beta-Tilt"
                    Moji = Moji & h
                    h = "      Gamma-Tilt"
                    Moji = Moji & h
                    Moji = Moji & vbCrLf
                    s = 1
                End If
                h = String.Format("{0,6:0}", i)
                ' The number is already right-aligned to six characters, so the VB6 "@@@@@@"
                ' pattern leaves a six-character string in place.
                h = VB6.Format(h, "@@@@@@")
                Moji = Moji & h

                ' DEC slot 1 feeds the Y-Decenter column and slot 2 the X-Decenter column,
                ' matching the heading order. TILT slots 1 to 3 then fill Alpha, Beta and Gamma.
                j = DEFINI.DEC(i, 1)
                If j = 0 Then
                    h = String.Format("{0,16:0.000000}", j)
                ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) <= 0.00001 Then
                    h = String.Format("{0,16:0.000E+00}", j)
                Else
                    h = String.Format("{0,16:0.000000}", j)
                End If
                Moji = Moji & h

                j = DEFINI.DEC(i, 2)
                If j = 0 Then
                    h = String.Format("{0,16:0.000000}", j)
                ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) <= 0.00001 Then
                    h = String.Format("{0,16:0.000E+00}", j)
                Else
                    h = String.Format("{0,16:0.000000}", j)
                End If
                Moji = Moji & h

                For u = 1 To 3
                    j = DEFINI.TILT(i, u)
                    If j = 0 Then
                        h = String.Format("{0,16:0.000000}", j)
                    ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) <= 0.00001 Then
                        h = String.Format("{0,16:0.000E+00}", j)
                    Else
                        h = String.Format("{0,16:0.000000}", j)
                    End If
                    Moji = Moji & h
                    If u = 3 Then
                        Moji = Moji & vbCrLf
                    End If
                Next u
            End If
        Next i

        h = "  ***** Evaluation Conditions ****"
        Moji = Moji & h & vbCrLf

        h = "                  "
        Moji = Moji & h
        ' The 18-space lead-in lines the No.n headings up above the value columns that follow the
        ' 18-character "Wavelength(micron)" label.
        For u = 1 To DEFINI.Nwave
            h = "      No." & String.Format("{0,1:0}", u) & ""
            Moji = Moji & h
        Next u


        Moji = Moji & vbCrLf

        '
        h = ""
        Moji = Moji & h
        h = "Wavelength(micron)"
        Moji = Moji & h
        For u = 1 To DEFINI.Nwave
            ' Wavelengths and weights share the same 10-wide, five-decimal cell, so each weight
            ' sits directly under its wavelength.
            h = String.Format("{0,10:0.00000}", ComAnalysis.WaveLen(u))
            Moji = Moji & h
        Next u
        Moji = Moji & vbCrLf

        '
        h = ""
        Moji = Moji & h
        h = "Weight            "
        Moji = Moji & h
        For u = 1 To DEFINI.Nwave
            h = String.Format("{0,10:0.00000}", ComAnalysis.WaveWgt(u))
            Moji = Moji & h
        Next u
        Moji = Moji & vbCrLf & vbCrLf


        h = "Ray Aiming Mode："
        Moji = Moji & h
        ' Only RayAiming values 0 and 1 have a label; any other value leaves the line without a
        ' mode name or line break.
        If ComAnalysis.RayAiming = 0 Then
            Moji = Moji & "Standard" & vbCrLf
        End If
        If ComAnalysis.RayAiming = 1 Then
            Moji = Moji & "Wide Angle" & vbCrLf
        End If
        ' The telecentric line is written only when IncidentTelecen is nonzero.
        If ComAnalysis.IncidentTelecen <> 0 Then
            h = "入射光テレセントリックの指定："
            Moji = Moji & h
            If ComAnalysis.IncidentTelecen = 0 Then
                Moji = Moji & "OFF" & vbCrLf
            End If
            If ComAnalysis.IncidentTelecen = 1 Then
                Moji = Moji & "ON" & vbCrLf
            End If
        End If

        h = "Fractional Ray Coordinate Type for 'Standard' Ray Aiming Mode："
        Moji = Moji & h
        If ComAnalysis.AplanaticAiming = 0 Then
            Moji = Moji & "Ray Coordinate On Entrance Pupil" & vbCrLf
        End If
        If ComAnalysis.AplanaticAiming = 1 Then
            Moji = Moji & "Ray Direction Cosine" & vbCrLf
        End If

        h = "Reference Sphere Radius at Image："
        Moji = Moji & h
        ' IRefSphereImgPos codes 0, 1 and 2 map to Exit Pupil, Last Surface and Infinite; the line
        ' break is appended afterwards in every case.
        If ComAnalysis.IRefSphereImgPos = 0 Then
            Moji = Moji & "Exit Pupil"
        End If
        If ComAnalysis.IRefSphereImgPos = 1 Then
            Moji = Moji & "Last Surface"
        End If
        If ComAnalysis.IRefSphereImgPos = 2 Then
            Moji = Moji & "Infinite"
        End If
        Moji = Moji & vbCrLf
        ' With DevelopMode 0 the Graphic Scale block is left out entirely; any other value adds
        ' it.
        If ComAnalysis.DevelopMode = 0 Then

        Else

            Moji = Moji & vbCrLf & vbCrLf & "  ***** Graphic Scale *****" & vbCrLf

            h = "  Londitudinal SA     "
            ' A line break goes before the scale headings.
            Moji = Moji & vbCrLf & h
            h = "Astigma              "
            Moji = Moji & h
            h = "%Distortion           "
            Moji = Moji & h
            h = "Lateral Color         "
            Moji = Moji & h & vbCrLf

            j = ComAnalysis.SAscaleV
            ' Scale values use a strict "less than 0.00001" test and six-decimal scientific form,
            ' unlike the tables above. For example, 0.05 prints as "0.050000" and 2E-06 as
            ' "2.000000E-06".
            If System.Math.Abs(j) = 0 Then
                h = j.ToString("0.000000")
            ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) < 0.00001 Then
                h = j.ToString("0.000000E+00")
            Else
                h = j.ToString("#####0.000000")
            End If

            ' RSet pads the text on the left to a fixed width, keeping the text's leftmost
            ' characters if it is longer. The first value in each row gets 16 columns and the rest
            ' get 22, so each number sits under its heading.
            h = RSet(h, 16)
            Moji = Moji & h

            j = ComAnalysis.ASTscaleV
            If System.Math.Abs(j) = 0 Then
                h = j.ToString("0.000000")
            ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) < 0.00001 Then
                h = j.ToString("0.000000E+00")
            Else
                h = j.ToString("#####0.000000")
            End If

            h = RSet(h, 22)
            Moji = Moji & h

            j = ComAnalysis.DISscaleV
            If System.Math.Abs(j) = 0 Then
                h = j.ToString("0.000000")
            ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) < 0.00001 Then
                h = j.ToString("0.000000E+00")
            Else
                h = j.ToString("#####0.000000")
            End If

            h = RSet(h, 22)
            Moji = Moji & h

            j = ComAnalysis.COLscaleV
            If System.Math.Abs(j) = 0 Then
                h = j.ToString("0.000000")
            ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) < 0.00001 Then
                h = j.ToString("0.000000E+00")
            Else
                h = j.ToString("#####0.000000")
            End If

            h = RSet(h, 22)
            Moji = Moji & h & vbCrLf

            h = "  Itercept Error"
            Moji = Moji & vbCrLf & h
            h = "      Spot diagram radius"
            Moji = Moji & h
            h = "  Defocus step interval for Multiple Spot diagram"
            Moji = Moji & h & vbCrLf

            j = ComAnalysis.COMscaleV
            If System.Math.Abs(j) = 0 Then
                h = j.ToString("0.000000")
            ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) < 0.00001 Then
                h = j.ToString("0.000000E+00")
            Else
                h = j.ToString("#####0.000000")
            End If

            h = RSet(h, 16)
            Moji = Moji & h

            j = ComAnalysis.SpdPlotScale
            If System.Math.Abs(j) = 0 Then
                h = j.ToString("0.000000")
            ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) < 0.00001 Then
                h = j.ToString("0.000000E+00")
            Else
                h = j.ToString("#####0.000000")
            End If

            h = RSet(h, 22)
            Moji = Moji & h

            ' The defocus step for multiple spot diagrams comes from NMinterface rather than
            ' ComAnalysis, but is formatted the same way as the other scales.
            j = NMinterface.SPDstepV
            If System.Math.Abs(j) = 0 Then
                h = j.ToString("0.000000")
            ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) < 0.00001 Then
                h = j.ToString("0.000000E+00")
            Else
                h = j.ToString("#####0.000000")
            End If

            h = RSet(h, 22)
            Moji = Moji & h & vbCrLf

            h = "  MTF Max Frequency  "
            Moji = Moji & vbCrLf & h
            h = " MTF Frequency Interval"
            Moji = Moji & h & vbCrLf

            j = ComAnalysis.MTFfrqMax
            If System.Math.Abs(j) = 0 Then
                h = j.ToString("0.000000")
            ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) < 0.00001 Then
                h = j.ToString("0.000000E+00")
            Else
                h = j.ToString("#####0.000000")
            End If

            h = RSet(h, 16)
            Moji = Moji & h

            j = ComAnalysis.MTFfrqInterval
            If System.Math.Abs(j) = 0 Then
                h = j.ToString("0.000000")
            ElseIf System.Math.Abs(j) >= 100000 Or System.Math.Abs(j) < 0.00001 Then
                h = j.ToString("0.000000E+00")
            Else
                h = j.ToString("#####0.000000")
            End If

            h = RSet(h, 22)
            Moji = Moji & h & vbCrLf
        End If


        '

        If WindowOutFlag = 0 Then
            ' Clearing first replaces any earlier clipboard content with the listing text.
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(Moji)


            ' The wait cursor is reset before the modal message box so the user does not see a
            ' busy cursor while confirming.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Dim MesStr As String


            If ComAnalysis.Language = "ENG" Then
                MesStr = "Copied to clipboard." & vbCrLf
            Else
                MesStr = "クリップボードに表示内容をコピーしました。" & vbCrLf
            End If
            MsgBox(MesStr, MsgBoxStyle.OkOnly, DEFINI.AppName)

            ' LensListOut rebuilds the listing with flag 1 and draws it. The nonzero flag keeps
            ' that rebuild from copying and calling LensListOut again, so there is no endless
            ' loop.
            LensListOut()
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub


' The handler only restores the cursor, so a failure leaves no message and no clipboard change
' unless the copy had already happened.
Err_Renamed:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
    End Sub

    ''' <summary>
    ''' Shows the lens listing on the DrawP panel. It switches the form into text-view mode, sizes
    ''' the panel from the measured header height and the surface count, then builds the text with
    ''' the language-specific listing builder and draws it in one call.
    ''' </summary>
    Private Sub LensListOut()

        Dim Moji As String
        Dim i As Double
        Dim j As Double
        Dim m As Double

        ' The Graphics object comes from AutoRedraw(DrawP). The font and brush created here are
        ' disposed both on the normal path and in the error handler.
        Dim grp As System.Drawing.Graphics = AutoRedraw(DrawP)
        Dim fnt As System.Drawing.Font = New System.Drawing.Font("ＭＳ 明朝", CType(10, Single), System.Drawing.FontStyle.Regular)
        Dim k_Brush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        Dim s As New System.Drawing.SizeF

        On Error GoTo Err_Renamed

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The panel is reset to the top-left at 2000 by 3000 before each draw, so an earlier,
        ' larger listing does not leave the panel oversized.
        DrawP.Top = 0
        DrawP.Left = 0
        DrawP.Width = 2000
        DrawP.Height = 3000

        grp.Clear(System.Drawing.Color.White)

        If ComAnalysis.Language = "ENG" Then
            Me.Text = "Lens Data"
        Else
            Me.Text = "レンズデータ"
        End If

        ' The graph and print menus are hidden while the form shows lens data as text.
        MnuGraph.Visible = False
        MnuPrint.Visible = False

        ' Only the header is measured here; its height, j, is the line-height unit for the size
        ' estimate below.
        Moji = vbCrLf + DEFINI.LensHeadder + vbCrLf
        s = grp.MeasureString(Moji, fnt)
        Dim dw As Double
        Dim x As Single
        Dim y As Single
        dw = s.Width
        j = s.Height
        x = 0
        ' The estimate allows 1.5 line heights per surface. For example, with j = 20 and 200
        ' surfaces, y = 44, i = 66 and m = 66 + 6000 = 6066, so the panel grows to 6116; with 10
        ' surfaces m = 366 and the 3000 default is kept.
        y = CType(j * 1.1 * 2, Single)
        i = y + j * 1.1
        m = i + DEFINI.Msurf * j * 1.5
        If m >= DrawP.Height Then
            DrawP.Height = m + 50
        End If

        If ComAnalysis.Language = "ENG" Then
            ' The builder is called with flag 1, so it only fills Moji, replacing the measured
            ' header with the full listing.
            LensListClip_English(Moji, 1)
        Else
            LensListClip(Moji, 1)
        End If

        x = 0
        ' The listing is drawn one scaled line height (j * 1.1) below the top, and the whole
        ' multi-line string goes out in a single DrawString call.
        y = CType(j * 1.1, Single)
        grp.DrawString(Moji, fnt, System.Drawing.Brushes.Black, x, y)
        fnt.Dispose()
        k_Brush.Dispose()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Sub
        '--------------------------------------------------------------------------------
        'エラーハンドラー

Err_Renamed:
        ' On any error the cursor is restored and the font and brush are still disposed before
        ' leaving.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        fnt.Dispose()
        k_Brush.Dispose()
        Exit Sub
    End Sub
End Class
