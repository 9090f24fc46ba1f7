' GMTFplot titles the form by RayInterFace and Language, chooses the wavelength range, and draws
' MTF plots. When RayInterFace is 7 it first builds a text header in MojiSave (image position,
' focus shift, wavelengths and weights). It then draws the base once and plots each distinct field
' slot from the stored MMTFG curves. Any other interface value draws the base and then the data
' once.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class GraphReport
	Inherits System.Windows.Forms.Form
	
	Private Sub GMTFplot()

        Dim ii, iy, ikk, maxlen, MaxCol, iLoop As Short
        Dim TotalMTFnum As Short
        Dim IsCombinField, IsPlotOn As Short
        Dim Stext As String
        Dim strTemp, MeridInfo As String
        Dim ChaingFocus As Short

        Stext = ""
        ChaingFocus = 0
        MnuDirect = 1
        If Language = "ENG" Then
            If RayInterFace = 4 Then
                Me.Text = "Geometric MTF"
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
                Me.Text = "Diffraction MTF"
            ElseIf RayInterFace = 7 Then
            End If
        Else
            If RayInterFace = 4 Then
                Me.Text = "幾何光学的MTF"
            ElseIf RayInterFace = 6 Or RayInterFace = 61 Then
                Me.Text = "波動光学的MTF"
            ElseIf RayInterFace = 7 Then
            End If
        End If

        ' A zero SPDwaveNbr uses all Nwave wavelengths; any other value restricts the loops below
        ' to index 1 only.
        If SPDwaveNbr = 0 Then
            iwStart = 1
            iwEnd = Nwave
        Else
            iwStart = 1
            iwEnd = 1
        End If

        If RayInterFace = 7 Then
            MojiSave = vbCrLf & LensHeadder & vbCrLf & vbCrLf
            If DevelopMode = 1 Or DispBfPos = 1 Then
                If Language = "ENG" Then
                    MojiSave = MojiSave & "Image Position: "
                Else
                    MojiSave = MojiSave & "像面評価位置："
                End If
                ' For a negative Th(Msurf) the "+" is dropped because the formatted value carries
                ' its own minus sign, e.g. "10.000-0.500".
                If Th(Msurf) >= 0 Then
                    MojiSave = MojiSave & "TH(" & Msurf - 1 & ")" & "+" & "TH(" & "" & Msurf & ")" & " = " & _
                    VB6.Format(Th(Msurf - 1), "0.000") & "+" & VB6.Format(Th(Msurf), "0.000") & vbCrLf
                Else
                    MojiSave = MojiSave & "TH(" & Msurf - 1 & ")" & "+" & "TH(" & "" & Msurf & ")" & "=" & _
                    VB6.Format(Th(Msurf - 1), "0.000") & VB6.Format(Th(Msurf), "0.000") & vbCrLf
                End If
            End If

            Dim dZ As Double
            Dim szBuf As String
            dZ = DefocusZ
            ' Zero prints as fixed "0.0000", since it would otherwise fall under the
            ' small-magnitude rule below.
            If dZ = 0 Then
                szBuf = VB6.Format(dZ, "0.0000")
            Else
                ' Magnitudes of 1000 or more, or 0.001 or less, switch to scientific: 0.0005 gives
                ' "5.000E-04", while 12.5 gives "12.5000".
                If Math.Abs(dZ) >= 1000 Or Math.Abs(dZ) <= 0.001 Then
                    szBuf = VB6.Format(dZ, "0.000E+00")
                Else
                    szBuf = VB6.Format(dZ, "0.0000")
                End If
            End If
            If Language = "ENG" Then
                MojiSave = MojiSave & "Focus Shift = " & szBuf & vbCrLf & vbCrLf
            Else
                MojiSave = MojiSave & "デフォーカス量＝" & szBuf & vbCrLf & vbCrLf
            End If

            If Language = "ENG" Then
                MojiSave = MojiSave & " Wavelen"
            Else
                MojiSave = MojiSave & "  波長  "
            End If
            For iWave = iwStart To iwEnd
                szBuf = VB6.Format((WaveLen(iWave)), "0.000000")
                ' The "@" mask right-aligns the text in an eight-character column so the
                ' wavelength and weight rows line up.
                szBuf = VB6.Format(szBuf, "@@@@@@@@")
                ' Only the last wavelength column ends the line.
                If iWave = iwEnd Then
                    MojiSave = MojiSave & "  " & szBuf & vbCrLf
                Else
                    MojiSave = MojiSave & "  " & szBuf
                End If
            Next iWave

            If Language = "ENG" Then
                MojiSave = MojiSave & " Weight "
            Else
                MojiSave = MojiSave & "  荷重  "
            End If
            For iWave = iwStart To iwEnd
                szBuf = VB6.Format(WaveWgt(iWave), "0.000")
                szBuf = VB6.Format(szBuf, "@@@@@@@@")
                If iWave = iwEnd Then
                    MojiSave = MojiSave & "  " & szBuf & vbCrLf
                Else
                    MojiSave = MojiSave & "  " & szBuf
                End If
            Next iWave

            MojiSave = MojiSave & vbCrLf

            Call PlotGMTFbase()

            ' Five field slots are scanned. A slot whose MTFObj equals an earlier slot jumps to
            ' NextField, so a repeated field height is plotted once. iLoop counts the slots that
            ' pass.
            For ii = 1 To 5

                If ii > 1 Then
                    For ikk = 1 To ii - 1
                        If MTFObj(ii) = MTFObj(ikk) Then
                            GoTo NextField
                        End If
                    Next ikk
                End If
                iLoop = iLoop + 1

                RayObjYV = MTFObj(ii)
                RayObjXV = 0.0#

                ' Index 0 of both MTFG rows is fixed at 1, and steps 1 to MTFstepNbr are copied
                ' from this slot's MMTFG data.
                MTFG(1, 0) = 1
                MTFG(2, 0) = 1
                For iy = 1 To MTFstepNbr
                    MTFG(1, iy) = MMTFG(ii, 1, iy)
                    MTFG(2, iy) = MMTFG(ii, 2, iy)
                Next iy

                ' iMTFfield tells PlotGMTFdata which slot it is drawing. A negative MMTFtyp skips
                ' the plot but still reaches the ChiefMemory update.
                iMTFfield = ii
                If MMTFtyp(ii) >= 0 Then
                    Call PlotGMTFdata()
                End If


                ' ChiefMemory(12) takes this slot's MTFChCos unless TrialFlag is 1, so the last
                ' distinct slot processed sets the final value.
                If TrialFlag <> 1 Then
                    ChiefMemory(12) = MTFChCos(ii)
                End If

NextField:

            Next ii
        Else
            ' Other interfaces plot whatever MTFG already holds, without building a header or
            ' looping over fields.
            Call PlotGMTFbase()
            Call PlotGMTFdata()
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub
End Class
