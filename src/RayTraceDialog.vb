' Collects one ray's object-field fraction, pupil fractions and wavelength number, checks them,
' traces the chief ray and then the requested ray, and shows the result in the Rout form. Load
' fills the boxes from DEFINI using one shared number-format rule, and each box's KeyPress and
' Leave handlers apply that rule again, with some of them also storing the value back into DEFINI.
' ExeButton_Click reads the boxes again and picks how to find the ray's start point from
' RayAiming, AplanaticAiming and RayAimingEasy. It runs the chief-ray traces first and then passes
' the computed pupil point to TSKEW. RayInterFace is 1 during the chief-ray traces and 0 before
' the final trace, and tempRayInterFace holds the earlier value so each early exit can put it
' back.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
''' <summary>
''' Single-ray trace dialog. It disables MIVIRO and LensDrawG while open and reads all inputs again on
''' Execute. Edits made in the boxes reach DEFINI only partly before Execute is pressed.
''' </summary>
Friend Class RayTraceDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Me.Close raises FormClosed, which also re-enables MIVIRO.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
        Me.Close()
        MIVIRO.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs one trace from the current box contents. The order is: read and check the inputs, scale
    ''' the object point, trace the chief ray at wavelength 1 and then at the chosen wavelength,
    ''' find the pupil point for the requested fractions, trace that ray with TSKEW, and show Rout
    ''' modally. Each failed check or trace restores RayInterFace and the cursor before it exits. A
    ''' successful run leaves RayInterFace at 0.
    ''' </summary>
    Private Sub ExeButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExeButton.Click
        Dim ApStopObjYC, ApStopObjXC As Double
        Dim ChiefRayPY, ChiefRayPX As Double
        Dim ChiefRayObjZC As Double
        Dim ChiefRayDx, ChiefRayDy As Double
        Dim PythaT, YcosP, XcosP As Double
        Dim ApStopRefY, ApStopRefX As Double
        Dim ApStopRef As Short
        Dim ApIrisDia As Double
        Dim temp As Double
        Dim ApStopSW As Short
        Dim ChiefRayCheck As Short
        Dim RayCheck, CurrentSurface As Short
        Dim ChiefRaySwitch As Double
        Dim WaveNo As Short
        Dim LensDataFName, ErrMessage As String

        ' The clear aperture of the stop surface ASTOP. In ray-aiming mode it turns the pupil
        ' fractions into stop coordinates, so a fraction of 0.5 with a value of 8 aims at 4.
        ApIrisDia = DEFINI.Clap(ASTOP)

        ' Closes any results window left from an earlier Execute before the new trace fills it
        ' again.
        Rout.Close()

        ' Keeps the caller's RayInterFace so that every exit path, the error handler included, can
        ' restore it after this method has changed it.
        tempRayInterFace = RayInterFace
        On Error GoTo ErrorHandler
        Cursor.Current = Cursors.WaitCursor

        ' Only the Y object fraction is read here. X and Z are forced to zero whatever the RayObjX
        ' and RayObjZ boxes hold, even though their handlers store values into DEFINI.
        DEFINI.RayObjYV = Val(RayObjY.Text)
        DEFINI.RayObjXV = 0.0#
        DEFINI.RayObjZV = 0.0#

        ' Wide-angle aiming with a first DEFINI.Th element of magnitude at least 1e8. The Y
        ' fraction is then a share of the field angle FANG, and the product must stay under 90
        ' degrees for the tangent below.
        If RayAiming = 1 And System.Math.Abs(DEFINI.Th(0)) >= 100000000.0# Then
            ChiefRaySwitch = FANG * DEFINI.RayObjYV
            If System.Math.Abs(ChiefRaySwitch) >= 90 Then
                If Language = "ENG" Then
                    MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OKOnly, DEFINI.AppName)
                Else
                    MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OKOnly, DEFINI.AppName)
                End If
                RayObjY.Focus()
                Exit Sub
            End If

            ' Turns the angle back into a fraction of tan(FANG). With FANG 20 and fraction 0.5 the
            ' angle is 10 degrees, and tan10/tan20 = 0.1763/0.3640 ≈ 0.4845, which then replaces
            ' the linear 0.5.
            ChiefRaySwitch = Math.Tan(ChiefRaySwitch * 3.14159265358979 / 180.0) / Math.Tan(FANG * 3.14159265358979 / 180.0)

        End If

        ' YobjXobjの保存
        RayObjYtemp = DEFINI.RayObjYV
        ' RayObjYtemp and RayObjXtemp keep the object point in the form the trace actually uses:
        ' the tangent-ratio value and zero X in the wide-angle case, the raw fractions otherwise.
        RayObjXtemp = DEFINI.RayObjXV
        If RayAiming = 1 And System.Math.Abs(DEFINI.Th(0)) >= 100000000.0# Then
            RayObjYtemp = ChiefRaySwitch
            RayObjXtemp = 0.0
        End If

        DEFINI.RayRefYV = Val(RayRefY.Text)
        ' The pupil fractions are limited to -1..1 only in aiming mode. In the other modes any
        ' value passes through to the SAY0 or SAY1 scaling below.
        If (RayAiming = 1) And (System.Math.Abs(DEFINI.RayRefYV) > 1.0#) Then
            If Language = "ENG" Then
                MsgBox("It should be -1.0=<(Fractional Coordinate)<=1.0 for 'Wide Angle' Ray Aiming", MsgBoxStyle.OKOnly, DEFINI.AppName)
            Else
                MsgBox("光線照準が‘広角’モードのとき、-1.0≦Y開口比率座標≦1.0が必要です", MsgBoxStyle.OKOnly, DEFINI.AppName)
            End If
            RayRefY.Focus()
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        DEFINI.RayRefXV = Val(RayRefX.Text)
        If (RayAiming = 1) And (System.Math.Abs(DEFINI.RayRefXV) > 1.0#) Then
            If Language = "ENG" Then
                MsgBox("It should be -1.0=<(Fractional Coordinate)<=1.0 for 'Wide Angle' Ray Aiming", MsgBoxStyle.OKOnly, DEFINI.AppName)
            Else
                MsgBox("光線照準が‘広角’モードのとき、-1.0≦X開口比率座標≦1.0が必要です", MsgBoxStyle.OKOnly, DEFINI.AppName)
            End If
            RayRefX.Focus()
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        ' The radial check catches pairs that pass one at a time. Y = 0.8 and X = 0.8 give R =
        ' sqrt(1.28) ≈ 1.131, which is rejected.
        temp = Math.Sqrt(DEFINI.RayRefYV ^ 2 + DEFINI.RayRefXV ^ 2)
        If (RayAiming = 1) And (temp > 1.0#) Then
            If Language = "ENG" Then
                MsgBox("It should be (Fractional Coordinate R=SQRT(x^2+y^2))<=1.0 for 'Wide Angle' Ray Aiming", MsgBoxStyle.OKOnly, DEFINI.AppName)
            Else
                MsgBox("光線照準が‘広角’モードのとき、-1.0≦X開口比率座標≦1.0が必要です", MsgBoxStyle.OKOnly, DEFINI.AppName)
            End If
            RayRefY.Focus()
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub

        End If

        ' Val accepts fractions, so "2.7" passes the range test and CShort later rounds it to 3.
        ' CShort uses banker's rounding, so 2.5 becomes 2. Text that is empty or not a number
        ' gives 0 and is rejected.
        DEFINI.WaveNbrV = Val(WaveNbr.Text)
        If (DEFINI.WaveNbrV < 1) Or (DEFINI.WaveNbrV > DEFINI.Nwave) Then
            If Language = "ENG" Then
                MsgBox("Wavelength Number is invalid", MsgBoxStyle.OKOnly, DEFINI.AppName)
            Else
                MsgBox("波長番号が不適切です", MsgBoxStyle.OKOnly, DEFINI.AppName)
            End If
            WaveNbr.Focus()
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        ' The object point is the field fraction scaled by SCY0. A fraction of 0.5 with SCY0 = 10
        ' gives 5, and zero X and Z stay zero.
        ApStopObjYC = DEFINI.RayObjYV * SCY0
        ApStopObjXC = DEFINI.RayObjXV * SCY0
        ChiefRayObjZC = DEFINI.RayObjZV * SCY0

        ' In the wide-angle infinite case the tangent-ratio value replaces the linear fraction, so
        ' 0.5 becomes about 0.4845 * SCY0 for FANG 20.
        If RayAiming = 1 And System.Math.Abs(DEFINI.Th(0)) >= 100000000.0# Then
            ApStopObjYC = ChiefRaySwitch * SCY0
            ApStopObjXC = 0.0# * SCY0
            ChiefRayObjZC = 0.0# * SCY0
        End If

        ' In aiming mode nothing is set here. ApStopRefY/X come later from RayStop or RayStopEP.
        ' The non-aplanatic branches scale the fractions by SAY1 when ASTOP is 0 and by SAY0
        ' otherwise. Only the telecentric, ASTOP = 0 case adds the object offset, so the aim point
        ' moves with the field point.
        If RayAiming = 1 Then
        ElseIf (AplanaticAiming = 0) Or (ObjNA <= 0.1) Then
            If (IncidentTelecen = 1) And (ASTOP = 0) Then
                ApStopRefY = ApStopObjYC + DEFINI.RayRefYV * SAY1
                ApStopRefX = ApStopObjXC + DEFINI.RayRefXV * SAY1
                WaveNo = CShort(DEFINI.WaveNbrV)
            ElseIf (IncidentTelecen = 1) And (ASTOP <> 0) Then
                ApStopRefY = DEFINI.RayRefYV * SAY0
                ApStopRefX = DEFINI.RayRefXV * SAY0
                WaveNo = CShort(DEFINI.WaveNbrV)
            ElseIf ASTOP = 0 Then
                ApStopRefY = DEFINI.RayRefYV * SAY1
                ApStopRefX = DEFINI.RayRefXV * SAY1
                WaveNo = CShort(DEFINI.WaveNbrV)
            Else
                ApStopRefY = DEFINI.RayRefYV * SAY0
                ApStopRefX = DEFINI.RayRefXV * SAY0
                WaveNo = CShort(DEFINI.WaveNbrV)
            End If

        End If

        ' The trace starts with no defocus, so any DefocusZ value from earlier work does not shift
        ' this ray.
        DefocusZ = 0.0#

        ' RayInterFace stays at 1 through the chief-ray traces and is cleared to 0 before TSKEW.
        RayInterFace = 1
        DEFINI.Nstop = ASTOP
        CurrentWave = DEFINI.WaveNbrV
        If CurrentWave = 0 Then CurrentWave = 1
        ICENT = 1
        RayCheck = 0
        If ASTOP >= 1 Then RayCheck = 1
        ChiefRayCheck = 1
        ChiefRayPX = 0.0
        ChiefRayPY = 0.0
        ' The first chief trace always uses wavelength 1, whatever number the user chose.
        ChiefTrace(ApStopObjYC, ApStopObjXC, ChiefRayObjZC, 1, ChiefRayPX, ChiefRayPY, ChiefRayCheck)

        ' The flag is read right after the call. An error here leaves the dialog open with the old
        ' RayInterFace back in place and no message from this method.
        If ChiefRayError Then
            RayInterFace = tempRayInterFace
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        ' Copies the image values from the wavelength-1 trace into the *1 globals. This keeps them
        ' apart from whatever the later traces for the chosen wavelength leave in yIMG, TFS and
        ' the rest.
        yIMG1 = yIMG : xIMG1 = xIMG : TFS1 = TFS : SFS1 = SFS : DIST1 = DIST
        SphereImY1 = SphereImY : SphereImR1 = SphereImR
        OPLchief1 = OPLchief : PlaneYeCt1 = PlaneYeCt

        ' Without aiming, the second chief trace runs only when the wavelength differs from 1,
        ' because the first trace already covered wavelength 1.
        If RayAiming = 0 Then
            WaveNo = CShort(DEFINI.WaveNbrV)
            If WaveNo <> 1 Then
                ChiefTrace(ApStopObjYC, ApStopObjXC, ChiefRayObjZC, WaveNo, ChiefRayPX, ChiefRayPY, ChiefRayCheck)
            End If
        Else
            ' In aiming mode WaveNo has not yet been assigned and is still 0, so this test passes.
            ' The trace therefore runs for the chosen wavelength even when that wavelength is 1.
            If WaveNo <> 1 Then
                WaveNo = CShort(DEFINI.WaveNbrV)
                ChiefTrace(ApStopObjYC, ApStopObjXC, ChiefRayObjZC, WaveNo, ChiefRayPX, ChiefRayPY, ChiefRayCheck)
            End If
        End If

        If ChiefRayError Then
            RayInterFace = tempRayInterFace
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        If RayAiming = 1 Then
            WaveNo = CShort(DEFINI.WaveNbrV)
            ' Aiming mode traces the chief ray once more through ChiefTraceWV for the chosen
            ' wavelength, before the requested ray is searched at the stop.
            ChiefTraceWV(ApStopObjYC, ApStopObjXC, ChiefRayObjZC, WaveNo, ChiefRayPX, ChiefRayPY, ChiefRayCheck)
            ' RayAimingEasy 0 or 1 searches with RayStop from the object point to the target stop
            ' coordinates. Any other value uses RayStopEP, which gets only the target offsets.
            If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
                ChiefRayDy = DEFINI.RayRefYV * ApIrisDia
                ChiefRayDx = DEFINI.RayRefXV * ApIrisDia
                RayStop(WaveNo, ApStopObjYC, ApStopObjXC, ChiefRayObjZC, ChiefRayDy, ChiefRayDx, ApStopRef, ChiefRayCheck)
                ' A nonzero ApStopRef means the search failed. IERRAY(1) = 11 picks the
                ' stop-radius message: the English text replaces the general one, while the
                ' Japanese text is added to it.
                If ApStopRef Then
                    If Language = "ENG" Then
                        ErrMessage = "Indicated ray not found."
                    Else
                        ErrMessage = "指定位置に入射する光線は見つかりません"
                    End If
                    If IERRAY(1) = 11 Then
                        If Language = "ENG" Then
                            ErrMessage = "Indicated ray is out of Stop Radius."
                        Else
                            ErrMessage = ErrMessage & vbCrLf & "絞り面の有効径外の座標が指定されました"
                        End If
                    End If
                    RayInterFace = tempRayInterFace
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    MsgBox(ErrMessage, MsgBoxStyle.OKOnly, DEFINI.AppName)
                    Exit Sub
                End If

                ' The ray's aim point is taken as its offset from the PlaneYeCt/PlaneXeCt values,
                ' not as an absolute position.
                ApStopRefY = PlaneYe - PlaneYeCt
                ApStopRefX = PlaneXe - PlaneXeCt
            Else
                ChiefRayDy = DEFINI.RayRefYV * ApIrisDia
                ChiefRayDx = DEFINI.RayRefXV * ApIrisDia
                RayStopEP(ChiefRayDy, ChiefRayDx, ApStopRefY, ApStopRefX, ApStopRef)
                If ApStopRef Then
                    RayInterFace = tempRayInterFace
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    If Language = "ENG" Then
                        MsgBox("Indicated ray not found.", MsgBoxStyle.OKOnly, DEFINI.AppName)
                    Else
                        MsgBox("指定位置に入射する光線は見つかりません", MsgBoxStyle.OKOnly, DEFINI.AppName)
                    End If
                    Exit Sub
                End If
            End If
        Else
            ' Aplanatic aiming interpolates direction cosines between the centre and the limits
            ' from AplanaticRef. Positive fractions scale toward the Up limit and negative ones
            ' toward the Lo limit, so the two halves may differ. With centre 0.1, Up 0.3 and Lo
            ' -0.05, +0.5 gives 0.2 and -0.5 gives 0.025.
            If (AplanaticAiming = 1) And (ObjNA > 0.1) Then
                Call AplanaticRef(ApStopObjYC, ApStopObjXC, ChiefRayObjZC, YcosUp, YcosLo, XcosUp, XcosLo, YcosCen, XcosCen, Ycos0X)
                If DEFINI.RayRefYV >= 0 Then
                    YcosP = YcosCen + DEFINI.RayRefYV * (YcosUp - YcosCen)
                Else
                    YcosP = YcosCen + DEFINI.RayRefYV * (YcosCen - YcosLo)
                End If
                If DEFINI.RayRefXV >= 0 Then
                    XcosP = XcosCen + DEFINI.RayRefXV * (XcosUp - XcosCen)
                Else
                    XcosP = XcosCen + DEFINI.RayRefXV * (XcosCen - XcosLo)
                End If

                ' The third direction cosine is taken from the unit-length rule. It is made
                ' negative when Th(0) + EntPupil is negative, so that the distance-over-cosine
                ' ratio below keeps its sign.
                PythaT = Math.Sqrt(1.0# - (YcosP ^ 2 + XcosP ^ 2))
                If (DEFINI.Th(0) + EntPupil) < 0.0# Then
                    PythaT = -PythaT
                End If
            End If
        End If

        RayInterFace = 0
        DEFINI.Nstop = ASTOP

        WaveNo = CShort(DEFINI.WaveNbrV)

        ApStopSW = 1
        CurrentSurface = 1
        RayCheck = 1
        ApStopRef = 0

        ' Aiming mode already holds its pupil point. In the aplanatic case both fractions at zero
        ' leave ApStopRefY/X at their initial zero, which sends the ray toward the centre.
        If RayAiming = 1 Then
        ElseIf AplanaticAiming = 1 And ObjNA > 0.1 Then
            If DEFINI.RayRefYV = 0.0 And DEFINI.RayRefXV = 0.0 Then
            Else
                ' Carries the direction over the distance Th(0) + EntPupil. With distance 100,
                ' YcosP 0.2 and PythaT 0.9798 this gives 20.41 plus the object Y.
                ApStopRefY = ((DEFINI.Th(0) + EntPupil) * YcosP) / PythaT + ApStopObjYC
                temp = ApStopRefY
                If Math.Abs(temp) < 1.0E-06 Then temp = 0.0#
                ApStopRefX = ((DEFINI.Th(0) + EntPupil) * XcosP) / PythaT + ApStopObjXC
                temp = ApStopRefX
                If Math.Abs(temp) < 0.00001 Then temp = ApStopRefX + 0.00001
            End If
        End If
        ' RayPupilY/X keep the aim point that goes to TSKEW, so other code can read where this ray
        ' was aimed.
        RayPupilY = ApStopRefY : RayPupilX = ApStopRefX
        ImageDirectionCheck = 0
        ' Traces the requested ray starting from surface 1, with ApStopSW and RayCheck both set to
        ' 1.
        TSKEW(WaveNo, ApStopSW, ApStopObjYC, ApStopObjXC, ChiefRayObjZC, ApStopRefY, ApStopRefX, CurrentSurface, RayCheck)

        RayInterFace = 0
        Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Shows Rout modally, with its graph menu hidden and its copy menu shown, so this method
        ' waits until the results window is closed.
        Rout.MnuGraph.Visible = False
        Rout.Copy.Visible = True
        Rout.ShowDialog()

        Exit Sub

' Restores RayInterFace and the cursor, then shows error 76 (path not found) apart from all other
' errors in the user's language. LensDataFName is added to the message.
ErrorHandler:

        RayInterFace = tempRayInterFace
        Cursor.Current = System.Windows.Forms.Cursors.Default
        FileClose(9)
        If Language = "ENG" Then
            If Err.Number = 76 Then
                MsgBox("File Path not found." & vbCrLf & LensDataFName, MsgBoxStyle.OKOnly, DEFINI.AppName)
            Else
                MsgBox("Unexpected Error ocurred.--RayTraceDialog.ExeButton_Click", MsgBoxStyle.OKOnly, DEFINI.AppName)
            End If
        Else
            If Err.Number = 76 Then
                MsgBox("パスが見つかりません。" & vbCrLf & LensDataFName, MsgBoxStyle.OKOnly, DEFINI.AppName)
            Else
                MsgBox("予期しないエラーが発生しました--RayTraceDialog.ExeButton_Click", MsgBoxStyle.OKOnly, DEFINI.AppName)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Sets the help file and topic, localizes the captions when Language is "ENG", places the form
    ''' 30 pixels from MIVIRO and fills the boxes from DEFINI.
    ''' </summary>
    Private Sub RayTraceDialog_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Fills and lays out the dialog. The help file path is built from the executable's folder
        ' plus hlp\MIVIRO.chm, and F1 help opens topic id 13003.
        Dim Nstop As Short

        Dim app_de As DirectoryInfo
        Dim app_ex As FileInfo
        Dim app_path As String

        app_ex = New FileInfo(System.Windows.Forms.Application.ExecutablePath)
        app_de = app_ex.Directory
        app_path = app_de.FullName
        HelpProvider1.HelpNamespace = app_path & "\hlp\MIVIRO.chm"

        MIVIRO.Enabled = False

        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TopicId)
        HelpProvider1.SetHelpKeyword(Me, "13003")

        If Language = "ENG" Then
            Me.Text = "Single Raytrace"
            CloseMenu.Text = "Close"
            HelpMenu.Text = "Help"
            ExeButton.Text = "Execute"
            CloseButton.Text = "Cancel"
            Label5.Text = "Fractional Coordinate Y"
            Label4.Text = "Fractional Coordinate X"
            Label6.Text = "Wave Nbr"
        End If

        StartPosition = FormStartPosition.Manual
        Me.Top = MIVIRO.Top + 30
        Me.Left = MIVIRO.Left + 30

        ' DEFINI.Nstop is set to 1 while the dialog is open. Execute sets it to ASTOP before each
        ' trace.
        DEFINI.Nstop = 1

        Nstop = 10000

        ' These two settings are written again each time the dialog loads, so values from an
        ' earlier session do not carry over.
        DEFINI.RayRefDelta = 0.01
        DEFINI.RayRefEps = 0.00001

        ' Shared display rule: zero is shown as 0.000000. Magnitudes of at least 1e5 or below 1e-5
        ' use scientific form, for example 0.000003 becomes 3.000000E-06. All other values use six
        ' decimals, for example 12.5 becomes 12.500000.
        If DEFINI.RayObjYV = 0.0# Then
            RayObjY.Text = VB6.Format(DEFINI.RayObjYV, "0.000000")
        ElseIf System.Math.Abs(DEFINI.RayObjYV) >= 100000 Or System.Math.Abs(DEFINI.RayObjYV) < 0.00001 Then
            RayObjY.Text = VB6.Format(DEFINI.RayObjYV, "0.000000E+00")
        Else
            RayObjY.Text = VB6.Format(DEFINI.RayObjYV, "#####0.000000")
        End If
        ' Sixteen @ placeholders fill from the right, so the text is right-aligned in a
        ' 16-character field with leading spaces.
        RayObjY.Text = VB6.Format(RayObjY.Text, "@@@@@@@@@@@@@@@@")
        If System.Math.Abs(DEFINI.RayObjXV) = 0.0# Then
            RayObjX.Text = VB6.Format(DEFINI.RayObjXV, "0.000000")
        ElseIf System.Math.Abs(DEFINI.RayObjXV) >= 100000 Or System.Math.Abs(DEFINI.RayObjXV) < 0.00001 Then
            RayObjX.Text = VB6.Format(DEFINI.RayObjXV, "0.000000E+00")
        Else
            RayObjX.Text = VB6.Format(DEFINI.RayObjXV, "#####0.000000")
        End If
        RayObjX.Text = VB6.Format(RayObjX.Text, "@@@@@@@@@@@@@@@@")
        If DEFINI.RayObjZV = 0.0# Then
            RayObjZ.Text = VB6.Format(DEFINI.RayObjZV, "0.000000")
        ElseIf System.Math.Abs(DEFINI.RayObjZV) >= 100000 Or System.Math.Abs(DEFINI.RayObjZV) < 0.00001 Then
            RayObjZ.Text = VB6.Format(DEFINI.RayObjZV, "0.000000E+00")
        Else
            RayObjZ.Text = VB6.Format(DEFINI.RayObjZV, "#####0.000000")
        End If
        RayObjZ.Text = VB6.Format(RayObjZ.Text, "@@@@@@@@@@@@@@@@")

        ' Integers are right-aligned in five characters the same way.
        RefSurfNbr.Text = VB6.Format(DEFINI.RefSurfNbrV, "@@@@@")
        If DEFINI.RayRefYV = 0.0# Then
            RayRefY.Text = VB6.Format(DEFINI.RayRefYV, "0.000000")
        ElseIf System.Math.Abs(DEFINI.RayRefYV) >= 100000 Or System.Math.Abs(DEFINI.RayRefYV) < 0.00001 Then
            RayRefY.Text = VB6.Format(DEFINI.RayRefYV, "0.000000E+00")
        Else
            RayRefY.Text = VB6.Format(DEFINI.RayRefYV, "#####0.000000")
        End If
        RayRefY.Text = VB6.Format(RayRefY.Text, "@@@@@@@@@@@@@@@@")
        If System.Math.Abs(DEFINI.RayRefXV) = 0.0# Then
            RayRefX.Text = VB6.Format(DEFINI.RayRefXV, "0.000000")
        ElseIf System.Math.Abs(DEFINI.RayRefXV) >= 100000 Or System.Math.Abs(DEFINI.RayRefXV) < 0.00001 Then
            RayRefX.Text = VB6.Format(DEFINI.RayRefXV, "0.000000E+00")
        Else
            RayRefX.Text = VB6.Format(DEFINI.RayRefXV, "#####0.000000")
        End If
        RayRefX.Text = VB6.Format(RayRefX.Text, "@@@@@@@@@@@@@@@@")
        WaveNbr.Text = VB6.Format(DEFINI.WaveNbrV, "@@@@@")

        ' MIVIRO and LensDrawG stay disabled until FormClosed re-enables them.
        MIVIRO.Enabled = False
        If LensDrawnFlag = 1 Then LensDrawG.Enabled = False

        ' Keeping the form on top stops it from falling behind MIVIRO, which it has disabled.
        TopMost = True

    End Sub

    ''' <summary>
    ''' Undoes the setup from Load: closes the result windows and enables MIVIRO again, and
    ''' LensDrawG too when LensDrawnFlag is 1. Focus goes back to the lens grid cell at LDcol,
    ''' LDrow.
    ''' </summary>
    Private Sub RayTraceDialog_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Rout.Close()
        Mout.Close()

        MIVIRO.Enabled = True

        If LensDrawnFlag = 1 Then LensDrawG.Enabled = True

        MIVIRO.Lens.CurrentCell = MIVIRO.Lens.Item(LDcol, LDrow)
        MIVIRO.Lens.Focus()

    End Sub

    ''' <summary>
    ''' Down moves to the first visible box in the order RayObjZ, RefSurfNbr, RayRefY, RayRefX,
    ''' WaveNbr, and falls back to ExeButton. Up always goes to RayObjY.
    ''' </summary>
    Private Sub RayObjX_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayObjX.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode

        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Down Then
            If RayObjZ.Visible Then
                RayObjZ.Focus()
            ElseIf RefSurfNbr.Visible Then
                RefSurfNbr.Focus()
            ElseIf RayRefY.Visible Then
                RayRefY.Focus()
            ElseIf RayRefX.Visible Then
                RayRefX.Focus()
            ElseIf WaveNbr.Visible Then
                WaveNbr.Focus()
            Else
                ExeButton.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            RayObjY.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter stores the value in DEFINI.RayObjXV and reformats the box. Every other character goes
    ''' to InpFloat with width 16 and mode 1. The key is then swallowed (KeyChar 0, Handled), so the
    ''' box text changes only through InpFloat.
    ''' </summary>
    Private Sub RayObjX_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayObjX.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim KEY As String

        KEY = Chr(KeyAscii)
        Select Case KEY
            Case vbCr
                TempText = ""
                DEFINI.RayObjXV = Val(RayObjX.Text)
                If DEFINI.RayObjXV = 0.0# Then
                    RayObjX.Text = VB6.Format(DEFINI.RayObjXV, "0.000000")
                ElseIf System.Math.Abs(DEFINI.RayObjXV) >= 100000 Or System.Math.Abs(DEFINI.RayObjXV) < 0.00001 Then
                    RayObjX.Text = VB6.Format(DEFINI.RayObjXV, "0.000000E+00")
                Else
                    RayObjX.Text = VB6.Format(DEFINI.RayObjXV, "#####0.000000")
                End If
                RayObjX.Text = VB6.Format(RayObjX.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(RayObjX, 16, KEY, 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Leaving the box stores and reformats the value just as Enter does, so tabbing away also
    ''' updates DEFINI.RayObjXV.
    ''' </summary>
    Private Sub RayObjX_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayObjX.Leave
        TempText = ""
        DEFINI.RayObjXV = Val(RayObjX.Text)
        If DEFINI.RayObjXV = 0.0# Then
            RayObjX.Text = VB6.Format(DEFINI.RayObjXV, "0.000000")
        ElseIf System.Math.Abs(DEFINI.RayObjXV) >= 100000 Or System.Math.Abs(DEFINI.RayObjXV) < 0.00001 Then
            RayObjX.Text = VB6.Format(DEFINI.RayObjXV, "0.000000E+00")
        Else
            RayObjX.Text = VB6.Format(DEFINI.RayObjXV, "#####0.000000")
        End If
        RayObjX.Text = VB6.Format(RayObjX.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub RayObjY_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayObjY.Click
        Me.RayObjY.SelectAll()
    End Sub
    ''' <summary>
    ''' Keeps the text from when the box got focus in Tag, so KeyUp can restore it on Escape.
    ''' </summary>
    Private Sub RayObjY_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayObjY.Enter
        Me.RayObjY.Tag = Me.RayObjY.Text
        Me.RayObjY.SelectAll()
    End Sub

    ''' <summary>
    ''' Down moves to RayRefY. Every other key, Up included, is marked handled here.
    ''' </summary>
    Private Sub RayObjY_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayObjY.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Down Then
            RayRefY.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the X and Z boxes, Enter only reformats the local value and stores nothing into
    ''' DEFINI. Execute reads RayObjY.Text again on its own.
    ''' </summary>
    Private Sub RayObjY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayObjY.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim SYo As Double
        Dim KEY As String

        KEY = Chr(KeyAscii)
        Select Case KEY
            Case vbCr
                TempText = ""
                SYo = Val(RayObjY.Text)
                If SYo = 0.0# Then
                    RayObjY.Text = VB6.Format(SYo, "0.000000")
                ElseIf System.Math.Abs(SYo) >= 100000 Or System.Math.Abs(SYo) < 0.00001 Then
                    RayObjY.Text = VB6.Format(SYo, "0.000000E+00")
                Else
                    RayObjY.Text = VB6.Format(SYo, "0.000000")
                End If
                RayObjY.Text = VB6.Format(RayObjY.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0

            Case Else
                InpFloat(RayObjY, 16, KEY, 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            Me.RayObjY.SelectAll()
        End If

    End Sub
    ''' <summary>
    ''' Escape puts back the text saved in Tag on Enter. With Option Strict Off, the Tag object is
    ''' converted to String on assignment.
    ''' </summary>
    Private Sub RayObjY_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayObjY.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.RayObjY.Text = Me.RayObjY.Tag
            Me.RayObjY.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box reformats it but, as with Enter, does not write DEFINI.RayObjYV.
    ''' </summary>
    Private Sub RayObjY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayObjY.Leave

        Dim SYo As Double

        TempText = ""
        SYo = Val(RayObjY.Text)
        If SYo = 0.0# Then
            RayObjY.Text = VB6.Format(SYo, "0.000000")
        ElseIf System.Math.Abs(SYo) >= 100000 Or System.Math.Abs(SYo) < 0.00001 Then
            RayObjY.Text = VB6.Format(SYo, "0.000000E+00")
        Else
            RayObjY.Text = VB6.Format(SYo, "0.000000")
        End If
        RayObjY.Text = VB6.Format(RayObjY.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    ''' <summary>
    ''' Down walks the same visible-box order as RayObjX, starting at RefSurfNbr. Up goes to
    ''' RayObjX.
    ''' </summary>
    Private Sub RayObjZ_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayObjZ.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.Down Then
            If RefSurfNbr.Visible Then
                RefSurfNbr.Focus()
            ElseIf RayRefY.Visible Then
                RayRefY.Focus()
            ElseIf RayRefX.Visible Then
                RayRefX.Focus()
            ElseIf WaveNbr.Visible Then
                WaveNbr.Focus()
            Else
                ExeButton.Focus()
            End If
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            RayObjX.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Enter stores DEFINI.RayObjZV and reformats the box. Execute still uses zero for Z.
    ''' </summary>
    Private Sub RayObjZ_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayObjZ.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim KEY As String

        KEY = Chr(KeyAscii)
        Select Case KEY
            Case vbCr
                TempText = ""
                DEFINI.RayObjZV = Val(RayObjZ.Text)
                If DEFINI.RayObjZV = 0.0# Then
                    RayObjZ.Text = VB6.Format(DEFINI.RayObjZV, "0.000000")
                ElseIf System.Math.Abs(DEFINI.RayObjZV) >= 100000 Or System.Math.Abs(DEFINI.RayObjZV) < 0.00001 Then
                    RayObjZ.Text = VB6.Format(DEFINI.RayObjZV, "0.000000E+00")
                Else
                    RayObjZ.Text = VB6.Format(DEFINI.RayObjZV, "#####0.000000")
                End If
                RayObjZ.Text = VB6.Format(RayObjZ.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0
            Case Else
                InpFloat(RayObjZ, 16, KEY, 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Stores and reformats on leaving, matching the Enter path.
    ''' </summary>
    Private Sub RayObjZ_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayObjZ.Leave
        TempText = ""
        DEFINI.RayObjZV = Val(RayObjZ.Text)
        If DEFINI.RayObjZV = 0.0# Then
            RayObjZ.Text = VB6.Format(DEFINI.RayObjZV, "0.000000")
        ElseIf System.Math.Abs(DEFINI.RayObjZV) >= 100000 Or System.Math.Abs(DEFINI.RayObjZV) < 0.00001 Then
            RayObjZ.Text = VB6.Format(DEFINI.RayObjZV, "0.000000E+00")
        Else
            RayObjZ.Text = VB6.Format(DEFINI.RayObjZV, "#####0.000000")
        End If
        RayObjZ.Text = VB6.Format(RayObjZ.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub RayRefX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayRefX.Click
        Me.RayRefX.SelectAll()
    End Sub

    Private Sub RayRefX_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayRefX.Enter
        Me.RayRefX.Tag = Me.RayRefX.Text
        Me.RayRefX.SelectAll()
    End Sub

    ''' <summary>
    ''' The arrow keys move between boxes: Down to Execute, Up to RayObjY, Left to RayRefY, Right to
    ''' WaveNbr. Every other key is marked handled.
    ''' </summary>
    Private Sub RayRefX_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayRefX.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Down Then
            ExeButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            RayObjY.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            RayRefY.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            WaveNbr.Focus()
        Else
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter only reformats. The X pupil fraction reaches DEFINI only when Execute reads the box.
    ''' </summary>
    Private Sub RayRefX_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayRefX.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim SYo As Double
        Dim KEY As String

        KEY = Chr(KeyAscii)
        Select Case KEY
            Case vbCr
                TempText = ""
                SYo = Val(RayRefX.Text)
                If SYo = 0.0# Then
                    RayRefX.Text = VB6.Format(SYo, "0.000000")
                ElseIf System.Math.Abs(SYo) >= 100000 Or System.Math.Abs(SYo) < 0.00001 Then
                    RayRefX.Text = VB6.Format(SYo, "0.000000E+00")
                Else
                    RayRefX.Text = VB6.Format(SYo, "#####0.000000")
                End If
                RayRefX.Text = VB6.Format(RayRefX.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0

            Case Else
                InpFloat(RayRefX, 16, KEY, 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            Me.RayRefX.SelectAll()

        End If

    End Sub
    Private Sub RayRefX_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayRefX.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.RayRefX.Text = Me.RayRefX.Tag
            Me.RayRefX.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Reformats on leaving without storing anything. A value in scientific form such as
    ''' 3.000000E-06 still reads back correctly through Val.
    ''' </summary>
    Private Sub RayRefX_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayRefX.Leave
        Dim SYo As Double
        TempText = ""
        SYo = Val(RayRefX.Text)
        If SYo = 0.0# Then
            RayRefX.Text = VB6.Format(SYo, "0.000000")
        ElseIf System.Math.Abs(SYo) >= 100000 Or System.Math.Abs(SYo) < 0.00001 Then
            RayRefX.Text = VB6.Format(SYo, "0.000000E+00")
        Else
            RayRefX.Text = VB6.Format(SYo, "#####0.000000")
        End If
        RayRefX.Text = VB6.Format(RayRefX.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub RayRefY_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayRefY.Click
        Me.RayRefY.SelectAll()
    End Sub
    Private Sub RayRefY_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RayRefY.Enter
        Me.RayRefY.Tag = Me.RayRefY.Text
        Me.RayRefY.SelectAll()
    End Sub

    ''' <summary>
    ''' Down goes to Execute, Up to RayObjY and Right to RayRefX. Every other key is marked handled.
    ''' </summary>
    Private Sub RayRefY_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RayRefY.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Down Then
            ExeButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            RayObjY.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Right Then
            RayRefX.Focus()
        Else
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Enter reformats only, using the same rule as the other boxes, and leaves DEFINI.RayRefYV for
    ''' Execute to set.
    ''' </summary>
    Private Sub RayRefY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RayRefY.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim SYo As Double
        Dim KEY As String

        KEY = Chr(KeyAscii)
        Select Case KEY
            Case vbCr
                TempText = ""
                SYo = Val(RayRefY.Text)
                If SYo = 0.0# Then
                    RayRefY.Text = VB6.Format(SYo, "0.000000")
                ElseIf System.Math.Abs(SYo) >= 100000 Or System.Math.Abs(SYo) < 0.00001 Then
                    RayRefY.Text = VB6.Format(SYo, "0.000000E+00")
                Else
                    RayRefY.Text = VB6.Format(SYo, "0.000000")
                End If
                RayRefY.Text = VB6.Format(RayRefY.Text, "@@@@@@@@@@@@@@@@")
                KeyAscii = 0

            Case Else
                InpFloat(RayRefY, 16, KEY, 1)
                KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            Me.RayRefY.SelectAll()
        End If
    End Sub
    Private Sub RayRefY_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RayRefY.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.RayRefY.Text = Me.RayRefY.Tag
            Me.RayRefY.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Reformats on leaving and stores nothing.
    ''' </summary>
    Private Sub RayRefY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RayRefY.Leave
        Dim SYo As Double
        TempText = ""
        SYo = Val(RayRefY.Text)
        If SYo = 0.0# Then
            RayRefY.Text = VB6.Format(SYo, "0.000000")
        ElseIf System.Math.Abs(SYo) >= 100000 Or System.Math.Abs(SYo) < 0.00001 Then
            RayRefY.Text = VB6.Format(SYo, "0.000000E+00")
        Else
            RayRefY.Text = VB6.Format(SYo, "0.000000")
        End If
        RayRefY.Text = VB6.Format(RayRefY.Text, "@@@@@@@@@@@@@@@@")
    End Sub

    Private Sub RefSurfNbr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefSurfNbr.Click

    End Sub

    ''' <summary>
    ''' Down goes to RayRefY. Up goes to RayObjZ or, if that is hidden, to RayObjX.
    ''' </summary>
    Private Sub RefSurfNbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RefSurfNbr.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Down Then
            RayRefY.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            If RayObjZ.Visible Then
                RayObjZ.Focus()
            ElseIf RayObjX.Visible Then
                RayObjX.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Enter or Tab stores the surface number, which must lie in 1..Msurf-1. With Msurf 10, the
    ''' range is 1..9. An out-of-range number shows a message and jumps past InpInt. A valid number
    ''' falls through, so InpInt also gets the Enter or Tab key.
    ''' </summary>
    Private Sub RefSurfNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RefSurfNbr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Key1 As String
        Dim KEY As String
        Dim Key2 As String
        KEY = Chr(KeyAscii)
        Key1 = Chr(&H8S)
        Key2 = vbCr
        Dim Key3 As String = vbTab
        If KEY = Key2 Or KEY = Key3 Then
            KeyAscii = 0
            TempText = ""
            RefSurfNbr.Text = VB6.Format(RefSurfNbr.Text, "@@@@@")
            DEFINI.RefSurfNbrV = CShort(Val(RefSurfNbr.Text))
            Select Case DEFINI.RefSurfNbrV
                Case Is < 1, Is > DEFINI.Msurf - 1
                    MsgBox("面番号が不適切です", MsgBoxStyle.OKOnly, DEFINI.AppName)
                    GoTo EventExitSub
            End Select
        End If
        InpInt(RefSurfNbr, 4, KEY)
        KeyAscii = 0
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Stores the number on leaving without the range check done by KeyPress. Empty text becomes 0.
    ''' </summary>
    Private Sub RefSurfNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RefSurfNbr.Leave
        Dim temp As Short

        TempText = ""
        temp = CShort(Val(RefSurfNbr.Text))
        RefSurfNbr.Text = VB6.Format(temp, "@@@@@")
        DEFINI.RefSurfNbrV = CShort(Val(RefSurfNbr.Text))
    End Sub

    Private Sub WaveNbr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WaveNbr.Click
        Me.WaveNbr.SelectAll()
    End Sub
    Private Sub WaveNbr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles WaveNbr.Enter
        Me.WaveNbr.Tag = WaveNbr.Text
        Me.WaveNbr.SelectAll()
    End Sub

    Private Sub WaveNbr_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles WaveNbr.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Down Then
            ExeButton.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Up Then
            RayObjY.Focus()
        ElseIf KeyCode = System.Windows.Forms.Keys.Left Then
            RayRefX.Focus()
        Else
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Enter or Tab only pads the text to five characters. Other keys go to InpInt with width 4.
    ''' Execute checks the number against Nwave.
    ''' </summary>
    Private Sub WaveNbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles WaveNbr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Key1 As String
        Dim KEY As String
        Dim Key2 As String
        KEY = Chr(KeyAscii)
        Key1 = Chr(&H8S)
        Key2 = vbCr
        Dim Key3 As String = vbTab
        If KEY = Key2 Or KEY = Key3 Then
            WaveNbr.Text = VB6.Format(WaveNbr.Text, "@@@@@")
            TempText = ""
            KeyAscii = 0
        Else
            InpInt(WaveNbr, 4, KEY)
            KeyAscii = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
            Me.WaveNbr.SelectAll()
        End If
    End Sub
    Private Sub WaveNbr_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles WaveNbr.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.WaveNbr.Text = Me.WaveNbr.Tag
            Me.WaveNbr.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Only pads the text. The wavelength number is not stored until Execute.
    ''' </summary>
    Private Sub WaveNbr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WaveNbr.Leave
        TempText = ""
        WaveNbr.Text = VB6.Format(WaveNbr.Text, "@@@@@")
    End Sub

    Private Sub RayObjY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayObjY.TextChanged

    End Sub

    Private Sub RayRefY_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RayRefY.TextChanged

    End Sub

    Private Sub RefSurfNbr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefSurfNbr.TextChanged

    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub

    ''' <summary>
    ''' Same close path as the Cancel button.
    ''' </summary>
    Private Sub CloseMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseMenu.Click
        Me.Close()
        MIVIRO.Enabled = True
    End Sub

    ''' <summary>
    ''' Makes two KeybdEvent calls with code 112 that differ only in the third argument, 0 and then
    ''' 2. Opening help depends on how the form reacts to that key, through the HelpProvider1
    ''' settings made in Load.
    ''' </summary>
    Private Sub HelpMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        Win7IntFace.KeybdEvent(112, 0, 0, 0)
        Win7IntFace.KeybdEvent(112, 0, 2, 0)
    End Sub

End Class
