' Draws a lens section with traced ray fans into the picture box DrawP and a header and value
' strip into DrawQ, and handles zoom, pan, reset, copy and form placement. Each redraw runs
' DrawBase, DrawBaseQ and DrawLensData, then DrawRays or DrawRaysAplanatic, which trace through
' ComAnalysis and draw with PlotSingleRay1. DrawBase must come first: it writes the scale, origin,
' bounds, CLAPforPLot and Thz that the later steps read. Zoom and pan handlers change only
' as_xzero_move, as_yzero_move, DrawScaleFactor and LenSca before rerunning the chain. View
' handlers other than Resize refuse to draw while Th(0) + EntPupil is within 1e-6 of zero.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class LensDrawG
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raster operation code passed to BitBlt so the source pixels are copied unchanged.
    ''' </summary>
    Const SRCCOPY As Integer = &HCC0020
    ''' <summary>
    ''' Win32 block copy between two device contexts; CaptureControl is its only caller here.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean

    ''' <summary>
    ''' Returns a new bitmap of the control's client area, made by copying the pixels now on the
    ''' control's device context. The caller owns the bitmap and must dispose it; CopyGraph does so
    ''' after placing it on the clipboard. The pixels come from the screen context, so the control
    ''' should be repainted first, which is why CopyGraph calls Refresh before capturing. A client
    ''' area of zero width or height makes the Bitmap constructor throw.
    ''' </summary>
    Public Function CaptureControl(ByVal ctrl As Control) As Bitmap
        Dim g As Graphics = ctrl.CreateGraphics
        ' The bitmap is created compatible with the control's Graphics and sized to the client
        ' area, so the blit below fills it exactly.
        Dim bmp As New Bitmap(ctrl.ClientRectangle.Width, ctrl.ClientRectangle.Height, g)
        Dim bmp_g As Graphics = Graphics.FromImage(bmp)
        ' While a Graphics holds its HDC it cannot be drawn on, so both handles are taken only
        ' around the blit and released before either Graphics is disposed.
        Dim h1 As IntPtr = g.GetHdc
        Dim h2 As IntPtr = bmp_g.GetHdc
        ' Copies from the top-left of the control's client area to the top-left of the bitmap,
        ' covering the full bitmap size.
        BitBlt(h2, 0, 0, bmp.Width, bmp.Height, h1, 0, 0, SRCCOPY)
        g.ReleaseHdc(h1)
        bmp_g.ReleaseHdc(h2)
        bmp_g.Dispose()
        g.Dispose()
        Return bmp
    End Function

    ''' <summary>
    ''' Resets pan offsets, zoom factor and LenSca to their start values and runs the full redraw
    ''' chain; LensDrawG_Activated calls it. When Th(0) + EntPupil is within 1e-6 of zero it shows
    ''' the stop message in the current language, sets ComAnalysis.SCY1 to 0 and draws nothing.
    ''' </summary>
    Private Sub LensDefalt()
        ' Example: Th(0) = 100 and EntPupil = -100 give a sum of 0 and are rejected; EntPupil =
        ' -99.9999995 leaves 0.0000005, still within the limit.
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            Dim MS1 As String
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        ' The pan offsets go back to 0 and DrawScaleFactor to 1 before DrawBase reads them.
        as_xzero_move = 0.0#
        as_yzero_move = 0.0#
        DrawScaleFactor = 1.0#
        ' LenSca carries the zoom level between redraws, because DrawBase divides it by each zoom
        ' step, so restoring LenScaOrigin undoes all zooming. With LenScaOrigin at 0 the next
        ' DrawBase refits the drawing and stores a fresh origin value.
        LenSca = LenScaOrigin
        DrawBase()
        DrawBaseQ()
        DrawLensData()
        ' Rays are drawn only when LenRayPlot is 1. RayAiming = 1 always takes DrawRays whatever
        ' AplanaticAiming holds; without aiming, AplanaticAiming = 0 takes DrawRays and any other
        ' value DrawRaysAplanatic. The same choice is repeated in every redraw handler below.
        If Not (LenRayPlot = 1) Then
            Exit Sub
        End If
        If (RayAiming = 1) Then
            DrawRays()
            Exit Sub
        End If
        If (AplanaticAiming = 0) Then
            DrawRays()
        Else
            DrawRaysAplanatic()
        End If
    End Sub

    ''' <summary>
    ''' Traces and draws one ray fan per object point, like DrawRays, except that without ray
    ''' aiming, with AplanaticAiming = 1 and ComAnalysis.ObjNA above 0.1, the rays after the first
    ''' are spaced evenly in a direction value from AplanaticRef instead of in height. Per object it
    ''' traces the chief ray, snapshots DataMemory, traces and draws each fan ray, restores
    ''' DataMemory, then optionally draws the chief ray. A drawing failure reported by
    ''' PlotSingleRay1 ends the whole run at ErrorFinal.
    ''' </summary>
    Private Sub DrawRaysAplanatic()
        Dim flag As Integer
        Dim flag1 As Integer
        Dim K0 As Integer
        Dim K1 As Integer
        Dim K2 As Integer
        Dim RayStart As Double
        Dim K3 As Integer
        Dim Ks As Integer
        Dim Xe As Double
        Dim Ye As Double
        Dim EPstep As Double
        Dim obj As Integer
        Dim K4 As Integer
        Dim K5 As Integer
        Dim XF As Double
        Dim XfLi As Double
        Dim XFi As Double
        Dim ZFi As Double
        Dim YF As Double
        Dim YF0 As Double
        Dim K6 As Integer
        Dim K7 As Integer
        Dim K8 As Integer
        Dim [InterFace] As Integer
        Dim RayErrorEnd As Integer
        Dim TanY As Double
        Dim YC As Double
        Dim XC As Double
        Dim ZC As Double
        Dim Yray As Double
        Dim Xray As Double
        Dim CLAPs As Double
        Dim CLAPe As Double
        Dim CLAP As Double
        Dim CLAPi As Double
        Dim CLAPj As Double
        Dim YcosLoT As Double
        Dim YcosUpT As Double
        ' Snapshot of DataMemory rows 0 to Msurf and columns 0 to 12; an Msurf above 104 raises an
        ' index error, which On Error sends to ErrorFinal.
        Dim object1(104, 12) As Object
        On Error GoTo ErrorFinal
        Dim pi As Double = 3.14159265358979
        ' RayInterFace is saved in [InterFace] and set to -1; each object then sets it to 1 for
        ' the chief trace and 0 for the fan, and ErrorFinal puts the saved value back.
        [InterFace] = RayInterFace
        RayInterFace = -1
        Dim ENP As Double
        ' EntPupil is saved here and written back at ErrorFinal, so a change made to it while
        ' tracing does not outlast the run.
        ENP = EntPupil
        For K0 = 1 To DrawObjNbrV
            ' An object with no rays requested jumps to L023 and draws nothing.
            If (ComAnalysis.DrawRaysNbrV(K0) <= 0) Then
                GoTo L023
            End If
            K1 = 1
            RayObjYtemp = ComAnalysis.DrawObjYV(K0)
            RayObjXtemp = ComAnalysis.DrawObjXV(K0)
            ' With ray aiming and |Th(0)| of 1e8 or more, the object's y value is read as a
            ' fraction of the angle FANG in degrees and turned into a ratio of tangents. Example:
            ' FANG = 30 and DrawObjYV = 0.5 give 15 degrees and tan 15° / tan 30° = 0.2679 /
            ' 0.5774 = 0.464 in RayObjYtemp, with RayObjXtemp set to 0. An angle of 90 or more
            ' ends the run with a message.
            If (ComAnalysis.RayAiming = 1 And (Math.Abs(DEFINI.Th(0)) >= 100000000.0#)) Then
                TanY = FANG * ComAnalysis.DrawObjYV(K0)
                If (Math.Abs(TanY) >= 90) Then
                    If (Language = "ENG") Then
                        MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                        Exit Sub
                    End If
                    MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    Exit Sub
                End If
                TanY = Math.Tan(TanY * pi / 180.0#) / Math.Tan(FANG * pi / 180.0#)
                RayObjYtemp = TanY
                RayObjXtemp = 0.0#
            End If
            ' The object point for the traces is DrawObjYV and DrawObjXV scaled by SCY0, on the
            ' plane ZC = 0. Example: SCY0 = 10 and DrawObjYV = 0.7 give YC = 7.
            YC = SCY0 * ComAnalysis.DrawObjYV(K0)
            XC = SCY0 * ComAnalysis.DrawObjXV(K0)
            ZC = 0
            ' Xe and Ye are 0, so every Yray, Xray, CLAPi and CLAPj set from them below starts at
            ' 0.
            Xe = 0.0#
            Ye = 0.0#
            ' The fan limits CLAPs and CLAPe are the fractions DrawRefVL and DrawRefVU of a base
            ' value: Clap of the stop surface under ray aiming, SAY1 when the stop is surface 0
            ' without aiming, SAY0 otherwise. Example: DrawRefVL = -1, DrawRefVU = 1 and SAY0 = 5
            ' give a fan from -5 to 5. With incident telecentric input and the stop on surface 0,
            ' Yray and Xray start at the object point instead.
            If (RayAiming = 1) Then
                CLAPi = Xe * DEFINI.Clap(ComAnalysis.ASTOP)
                CLAPj = Ye * DEFINI.Clap(ComAnalysis.ASTOP)
                CLAPs = ComAnalysis.DrawRefVL(K0) * DEFINI.Clap(ComAnalysis.ASTOP)
                CLAPe = ComAnalysis.DrawRefVU(K0) * DEFINI.Clap(ComAnalysis.ASTOP)
            ElseIf (IncidentTelecen = 1 And ComAnalysis.ASTOP = 0) Then
                Yray = YC
                Xray = XC
                CLAPs = ComAnalysis.DrawRefVL(K0) * SAY1
                CLAPe = ComAnalysis.DrawRefVU(K0) * SAY1
            ElseIf (IncidentTelecen = 1 And ComAnalysis.ASTOP <> 0) Then
                Yray = Xe * SAY0
                Xray = Ye * SAY0
                CLAPs = ComAnalysis.DrawRefVL(K0) * SAY0
                CLAPe = ComAnalysis.DrawRefVU(K0) * SAY0
            ElseIf (ComAnalysis.ASTOP <> 0) Then
                Yray = Xe * SAY0
                Xray = Ye * SAY0
                CLAPs = ComAnalysis.DrawRefVL(K0) * SAY0
                CLAPe = ComAnalysis.DrawRefVU(K0) * SAY0
            Else
                Yray = Xe * SAY1
                Xray = Ye * SAY1
                CLAPs = ComAnalysis.DrawRefVL(K0) * SAY1
                CLAPe = ComAnalysis.DrawRefVU(K0) * SAY1
            End If
            ' Setup for the chief ray: RayInterFace is 1 during its trace, Nstop and ICENT are set
            ' in ComAnalysis, and K1 becomes 1 only when the stop is surface 1 or later.
            K3 = RayInterFace
            RayInterFace = 1
            Nstop = ComAnalysis.ASTOP
            K4 = 1
            K5 = 1
            ComAnalysis.ICENT = 1
            K1 = 0
            If (ComAnalysis.ASTOP >= 1) Then
                K1 = 1
            End If
            K6 = 0
            XF = 0.0#
            YF = 0.0#
            Ks = 1
            ' ChiefErrMessageDispFlag is 1 only for the duration of ChiefTrace and drops back to 0
            ' straight after it.
            ComAnalysis.ChiefErrMessageDispFlag = 1
            ComAnalysis.ChiefTrace(YC, XC, ZC, K4, XF, YF, K6)
            ComAnalysis.ChiefErrMessageDispFlag = 0
            Ks = 0
            ' A failed chief ray skips the whole fan and the chief-ray plot for this object.
            If (ComAnalysis.ChiefRayError <> 0) Then
                GoTo L023
            End If
            ' DataMemory as left by the chief trace is copied out here and copied back after the
            ' fan, so the chief-ray plot at the end reads the chief trace rather than the last fan
            ' ray.
            For flag = 0 To DEFINI.Msurf
                For flag1 = 0 To 12
                    object1(flag, flag1) = DEFINI.DataMemory(flag, flag1)
                Next
            Next
            If (Not (RayAiming = 1)) Then
                ' AplanaticRef fills direction values for the object point, and the fan ends are
                ' placed relative to the centre value. Example: YcosCen = 0, YcosLo = -0.3, YcosUp
                ' = 0.3, DrawRefVL = -1 and DrawRefVU = 1 give YcosLoT = 0 + (-1)(0.3) = -0.3 and
                ' YcosUpT = 0 + 1(0.3) = 0.3.
                If (AplanaticAiming = 1 And ComAnalysis.ObjNA > 0.1) Then
                    ComAnalysis.AplanaticRef(YC, XC, ZC, ComAnalysis.YcosUp, ComAnalysis.YcosLo, ComAnalysis.XcosUp, ComAnalysis.XcosLo, ComAnalysis.YcosCen, ComAnalysis.XcosCen, ComAnalysis.Ycos0X)
                    YcosLoT = ComAnalysis.YcosCen + ComAnalysis.DrawRefVL(K0) * (ComAnalysis.YcosCen - ComAnalysis.YcosLo)
                    YcosUpT = ComAnalysis.YcosCen + ComAnalysis.DrawRefVU(K0) * (ComAnalysis.YcosUp - ComAnalysis.YcosCen)
                End If
            End If
            K3 = ComAnalysis.RayInterFace
            RayInterFace = 0
            K1 = 1
            K7 = 1
            K5 = 1
            ' Spacing between fan rays is the span divided by one less than the ray count, or the
            ' whole span for a single ray, either in height (RayStart) or in the AplanaticRef
            ' direction value (EPstep). Example: CLAPs = -5, CLAPe = 5 and 5 rays give a step of
            ' 2.5 and heights -5, -2.5, 0, 2.5, 5.
            If (RayAiming = 1) Then
                RayStart = CLAPe - CLAPs
                If (ComAnalysis.DrawRaysNbrV(K0) > 1.0#) Then
                    RayStart = (CLAPe - CLAPs) / (ComAnalysis.DrawRaysNbrV(K0) - 1)
                End If
            ElseIf (AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1) Then
                RayStart = CLAPe - CLAPs
                If (ComAnalysis.DrawRaysNbrV(K0) > 1.0#) Then
                    RayStart = (CLAPe - CLAPs) / (ComAnalysis.DrawRaysNbrV(K0) - 1.0#)
                End If
            Else
                EPstep = YcosUpT - YcosLoT
                If (ComAnalysis.DrawRaysNbrV(K0) > 1.0#) Then
                    EPstep = (YcosUpT - YcosLoT) / (ComAnalysis.DrawRaysNbrV(K0) - 1.0#)
                End If
            End If
            ' Each fan starts at CLAPs. XfLi starts at the lower direction value and is advanced
            ' after each ray in aplanatic mode, so the first ray uses CLAPs and later ones the
            ' height derived from XfLi.
            CLAP = CLAPs
            YF0 = 0.0#
            XfLi = YcosLoT
            XFi = 0.0#
            If (IncidentTelecen = 1) Then
                CLAP = CLAP
            End If
            For K2 = 1 To ComAnalysis.DrawRaysNbrV(K0)
                ' Under ray aiming the pupil point (CLAP, YF0) becomes an aimed point.
                ' RayAimingEasy modes 0 and 1 call RayStop and take PlaneYe and PlaneXe minus
                ' PlaneYeCt and PlaneXeCt; other modes get the point straight from RayStopEP.
                ' RayErrorEnd reports an aiming failure.
                If (ComAnalysis.RayAiming = 1) Then
                    RayErrorEnd = 0
                    CLAPi = CLAP
                    CLAPj = YF0
                    If (ComAnalysis.RayAimingEasy = 0 Or ComAnalysis.RayAimingEasy = 1) Then
                        ComAnalysis.RayStop(K7, YC, XC, ZC, CLAPi, CLAPj, RayErrorEnd, K8)
                        Yray = ComAnalysis.PlaneYe - ComAnalysis.PlaneYeCt
                        Xray = ComAnalysis.PlaneXe - ComAnalysis.PlaneXeCt
                    Else
                        ComAnalysis.RayStopEP(CLAPi, CLAPj, Yray, Xray, RayErrorEnd)
                    End If
                End If
                ' TSKEW is given the aimed point: with mode 0 only when aiming reported no error,
                ' with other aiming modes in all cases, and without aiming it gets the pupil
                ' height CLAP and YF0 directly.
                If (ComAnalysis.RayAiming = 1 And ComAnalysis.RayAimingEasy = 0) Then
                    If (RayErrorEnd = 0) Then
                        ComAnalysis.TSKEW(K7, K1, YC, XC, ZC, Yray, Xray, K5, K8)
                    End If
                ElseIf (ComAnalysis.RayAiming = 1 And ComAnalysis.RayAimingEasy <> 0) Then
                    ComAnalysis.TSKEW(K7, K1, YC, XC, ZC, Yray, Xray, K5, K8)
                Else
                    ComAnalysis.TSKEW(K7, K1, YC, XC, ZC, CLAP, YF0, K5, K8)
                End If
                ' Draws the ray just traced in the colour of object K0, solid; a nonzero obj means
                ' drawing failed and ends the run.
                PlotSingleRay1(K0, 0, obj)
                If (obj <> 0) Then
                    GoTo ErrorFinal
                End If
                If (ComAnalysis.RayAiming = 1) Then
                    ' Height steps apply under aiming and whenever the aplanatic spacing is off.
                    CLAP = CLAP + RayStart
                ElseIf (AplanaticAiming = 0 Or ComAnalysis.ObjNA <= 0.1) Then
                    CLAP = CLAP + RayStart
                Else
                    ' In the aplanatic step XfLi advances by EPstep, XFi is fixed at XcosCen, and
                    ' ZFi = sqrt(1 - XFi² - XfLi²) completes the unit direction, its sign
                    ' following Th(0) + EntPupil. CLAP is the height where that direction,
                    ' starting at YC, crosses a plane Th(0) + EntPupil away. Example: Th(0) +
                    ' EntPupil = 100, XfLi = 0.1 and XFi = 0 give ZFi = 0.99499 and CLAP = 100 ×
                    ' 0.1 / 0.99499 + YC = 10.05 + YC. A sum of squares above 1 makes Math.Sqrt
                    ' return NaN.
                    XfLi = XfLi + EPstep
                    XFi = ComAnalysis.XcosCen
                    ZFi = Math.Sqrt(1.0# - (XFi ^ 2 + XfLi ^ 2))
                    If (DEFINI.Th(0) + ComAnalysis.EntPupil < 0.0#) Then
                        ZFi = -ZFi
                    End If
                    CLAP = (DEFINI.Th(0) + ComAnalysis.EntPupil) * XfLi / ZFi + YC
                    YF0 = 0.0#
                End If
            Next
            ' After the fan, aiming modes 0 and 1 aim once more at the pupil centre (0, 0) before
            ' the chief ray is drawn.
            If (ComAnalysis.RayAiming = 1 And (ComAnalysis.RayAimingEasy = 0 Or ComAnalysis.RayAimingEasy = 1)) Then
                ComAnalysis.RayStop(K7, YC, XC, ZC, 0.0#, 0.0#, RayErrorEnd, K8)
                Yray = ComAnalysis.PlaneYe - ComAnalysis.PlaneYeCt
                Xray = ComAnalysis.PlaneXe - ComAnalysis.PlaneXeCt
            End If
            ' PlotSingleRay1 stops a ray at surface IERRAY(2) while IERRAY(1) is nonzero; clearing
            ' both lets the chief ray be drawn over the full range.
            ComAnalysis.IERRAY(1) = 0
            ComAnalysis.IERRAY(2) = 0
            For flag = 0 To DEFINI.Msurf
                For flag1 = 0 To 12
                    DEFINI.DataMemory(flag, flag1) = object1(flag, flag1)
                Next
            Next
            ' The chief ray is drawn dotted (iChief = 1) only when ChiefRayPlotFlag is 1;
            ' otherwise obj still holds the result of the last fan ray.
            If (ChiefRayPlotFlag = 1) Then
                PlotSingleRay1(K0, 1, obj)
            End If
            If (obj <> 0) Then
                GoTo ErrorFinal
            End If
' At the end of each object, RayInterFace goes back to K3, the value read just after the chief
' trace.
L023:
            ComAnalysis.RayInterFace = K3
        Next
' No Exit Sub separates these labels, so a normal finish falls through L999 into ErrorFinal and
' both a normal finish and an error run the restores below.
L999:
        ComAnalysis.RayInterFace = [InterFace]
ErrorFinal:
        ComAnalysis.RayInterFace = [InterFace]
        ComAnalysis.EntPupil = ENP
    End Sub

    ''' <summary>
    ''' Traces and draws one fan of evenly spaced rays per object point, plus the optional chief
    ''' ray, with the same per-object steps as DrawRaysAplanatic. It takes the object point from
    ''' RayObjYtemp and RayObjXtemp, keeps the saved RayInterFace in the shared
    ''' ComAnalysis.tempRayInterFace, shows a wait cursor, and leaves through ErrorFinal after the
    ''' field-angle message.
    ''' </summary>
    Private Sub DrawRays()
        Dim Yi As Double
        Dim Xi As Double
        Dim K0 As Integer
        Dim K1 As Integer
        Dim K2 As Integer
        Dim K3 As Integer
        Dim K4 As Integer
        Dim RayStart As Double
        Dim K5 As Integer
        Dim K6 As Integer
        Dim Ks As Integer
        Dim CLAP As Double
        Dim CurrentY As Double
        Dim CurrentX As Double
        Dim K7 As Integer
        Dim K8 As Integer
        Dim nn As Integer
        Dim RayErrorEnd As Integer
        Dim TanY As Double
        Dim YC As Double
        Dim XC As Double
        Dim ZC As Double
        Dim Yray As Double
        Dim Xray As Double
        Dim CLAPs As Double
        Dim CLAPe As Double
        Dim CLAPi As Double
        Dim CLAPj As Double
        Dim XF As Double
        Dim YF As Double
        Dim Zcos As Double
        ' Same DataMemory snapshot as in DrawRaysAplanatic, limited to 105 rows.
        Dim object1(104, 12) As Object
        On Error GoTo ErrorFinal
        Dim pi As Double = 3.14159265358979
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The saved RayInterFace lives in ComAnalysis.tempRayInterFace and is read back from there
        ' at both exits, so anything that writes that field during the run changes what is
        ' restored.
        ComAnalysis.tempRayInterFace = ComAnalysis.RayInterFace
        ComAnalysis.RayInterFace = -1
        Dim ENP As Double
        ENP = ComAnalysis.EntPupil
        For K0 = 1 To DrawObjNbrV
            If (DrawRaysNbrV(K0) <= 0) Then
                GoTo L023
            End If
            K1 = 1
            RayObjYtemp = DrawObjYV(K0)
            RayObjXtemp = DrawObjXV(K0)
            ' Object at infinity as in DrawRaysAplanatic; here an angle of 90 degrees or more
            ' leaves through ErrorFinal, which also restores the cursor, RayInterFace and
            ' EntPupil.
            If (ComAnalysis.RayAiming = 1 And (Math.Abs(DEFINI.Th(0)) >= 100000000.0#)) Then
                TanY = FANG * DrawObjYV(K0)
                If (Math.Abs(TanY) >= 90) Then
                    If (Language = "ENG") Then
                        MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, DEFINI.AppName)
                        GoTo ErrorFinal
                    End If
                    MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, DEFINI.AppName)
                    GoTo ErrorFinal
                End If
                TanY = Math.Tan(TanY * pi / 180.0#) / Math.Tan(FANG * pi / 180.0#)
                RayObjYtemp = TanY
                RayObjXtemp = 0.0#
            End If
            ' The object point uses RayObjYtemp and RayObjXtemp, so with an object at infinity the
            ' tangent ratio above sets YC. Example: SCY0 = 20 and a ratio of 0.464 give YC = 9.28.
            YC = SCY0 * RayObjYtemp
            XC = SCY0 * RayObjXtemp
            ZC = 0
            Yi = 0.0#
            Xi = 0.0#
            ' Base value for the fan ends: Clap of the stop surface under ray aiming, SAY1 when
            ' the stop is surface 0, SAY0 otherwise. Telecentric input with the stop on surface 0
            ' also starts Yray and Xray at the object point.
            If (ComAnalysis.RayAiming = 1) Then
                CLAPi = Yi * DEFINI.Clap(ASTOP)
                CLAPj = Xi * DEFINI.Clap(ComAnalysis.ASTOP)
                CLAPs = DrawRefVL(K0) * DEFINI.Clap(ComAnalysis.ASTOP)
                CLAPe = DrawRefVU(K0) * DEFINI.Clap(ComAnalysis.ASTOP)
            Else
                If (ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP = 0) Then
                    Yray = YC
                    Xray = XC
                    CLAPs = DrawRefVL(K0) * ComAnalysis.SAY1
                    CLAPe = DrawRefVU(K0) * ComAnalysis.SAY1
                Else
                    If (ComAnalysis.IncidentTelecen = 1 And ComAnalysis.ASTOP <> 0) Then
                        Yray = Yi * SAY0
                        Xray = Xi * SAY0
                        CLAPs = DrawRefVL(K0) * SAY0
                        CLAPe = DrawRefVU(K0) * SAY0
                    Else
                        If (ComAnalysis.ASTOP = 0) Then
                            Yray = Yi * ComAnalysis.SAY1
                            Xray = Xi * ComAnalysis.SAY1
                            CLAPs = DrawRefVL(K0) * ComAnalysis.SAY1
                            CLAPe = DrawRefVU(K0) * ComAnalysis.SAY1
                        Else
                            Yray = Yi * SAY0
                            Xray = Xi * SAY0
                            CLAPs = DrawRefVL(K0) * SAY0
                            CLAPe = DrawRefVU(K0) * SAY0
                        End If
                    End If
                End If
            End If
            K3 = RayInterFace
            RayInterFace = 1
            Nstop = ComAnalysis.ASTOP
            K4 = 1
            K5 = 1
            ComAnalysis.ICENT = 1
            K1 = 0
            If (ComAnalysis.ASTOP >= 1) Then
                K1 = 1
            End If
            K6 = 0
            XF = 0.0#
            YF = 0.0#
            Ks = 1
            ComAnalysis.ChiefErrMessageDispFlag = 1
            ' The message flag is raised only for this call; on ChiefRayError the object's fan and
            ' chief-ray plot are skipped.
            ComAnalysis.ChiefTrace(YC, XC, ZC, K4, XF, YF, K6)
            ComAnalysis.ChiefErrMessageDispFlag = 0
            Ks = 0
            If (ComAnalysis.ChiefRayError <> 0) Then
                GoTo L023
            End If
            ' DataMemory after the chief trace is saved here and restored after the fan, so the
            ' chief-ray plot reads the chief trace.
            For flag As Integer = 0 To DEFINI.Msurf
                For flag1 As Integer = 0 To 12
                    object1(flag, flag1) = DEFINI.DataMemory(flag, flag1)
                Next
            Next
            K3 = ComAnalysis.RayInterFace
            RayInterFace = 0
            K1 = 1
            K7 = 1
            K5 = 1
            ' Even height spacing: 4 rays from -6 to 6 give a step of 12 / 3 = 4 and heights -6,
            ' -2, 2, 6. A single ray gets the whole span as its step, which has no effect after
            ' the only ray.
            RayStart = CLAPe - CLAPs
            If (DrawRaysNbrV(K0) > 1.0#) Then
                RayStart = (CLAPe - CLAPs) / (DrawRaysNbrV(K0) - 1.0#)
            End If
            CLAP = CLAPs
            ' With IncidentTelecen = 1 the fan also starts at CLAPs and keeps the same step.
            If (ComAnalysis.IncidentTelecen = 1) Then
                CLAP = CLAPs
            End If
            ' Zcos stays 0 and is passed as the second pupil coordinate, so every fan ray has a
            ' zero x pupil coordinate.
            Zcos = 0.0#
            For K2 = 1 To DrawRaysNbrV(K0)
                If (ComAnalysis.RayAiming = 1) Then
                    RayErrorEnd = 0
                    CLAPi = CLAP
                    CLAPj = Zcos
                    If (ComAnalysis.RayAimingEasy = 0 Or ComAnalysis.RayAimingEasy = 1) Then
                        ComAnalysis.RayStop(K7, YC, XC, ZC, CLAPi, CLAPj, RayErrorEnd, K8)
                        CurrentY = PlaneYe - PlaneYeCt
                        CurrentX = PlaneXe - PlaneXeCt
                    Else
                        ComAnalysis.RayStopEP(CLAPi, CLAPj, CurrentY, CurrentX, RayErrorEnd)
                    End If
                End If
                ' Aiming modes 0, 1 and 2 trace only when aiming reported no error. With aiming on
                ' and any other mode, RayStopEP has run, and the Else branch passes CLAP and Zcos
                ' as in the unaimed case.
                If (ComAnalysis.RayAiming = 1 And ComAnalysis.RayAimingEasy = 0) Then
                    If (RayErrorEnd = 0) Then
                        ComAnalysis.TSKEW(K7, K1, YC, XC, ZC, CurrentY, CurrentX, K5, K8)
                    End If
                ElseIf (ComAnalysis.RayAiming = 1 And ComAnalysis.RayAimingEasy = 1) Then
                    If (RayErrorEnd = 0) Then
                        ComAnalysis.TSKEW(K7, K1, YC, XC, ZC, CurrentY, CurrentX, K5, K8)
                    End If
                ElseIf (ComAnalysis.RayAiming = 1 And ComAnalysis.RayAimingEasy = 2) Then
                    If (RayErrorEnd = 0) Then
                        ComAnalysis.TSKEW(K7, K1, YC, XC, ZC, CurrentY, CurrentX, K5, K8)
                    End If
                Else
                    ComAnalysis.TSKEW(K7, K1, YC, XC, ZC, CLAP, Zcos, K5, K8)
                End If
                ' Draws the ray just traced; a nonzero nn ends the run through ErrorFinal.
                PlotSingleRay1(K0, 0, nn)
                If (nn <> 0) Then
                    GoTo ErrorFinal
                End If
                CLAP = CLAP + RayStart
            Next
            ' Modes 0 and 1 aim once more at the pupil centre after the fan.
            If (ComAnalysis.RayAiming = 1 And (ComAnalysis.RayAimingEasy = 0 Or ComAnalysis.RayAimingEasy = 1)) Then
                ComAnalysis.RayStop(K7, YC, XC, ZC, 0.0#, 0.0#, RayErrorEnd, K8)
                Yray = PlaneYe - PlaneYeCt
                Xray = PlaneXe - PlaneXeCt
            End If
            ' Cleared so PlotSingleRay1 does not cut the chief ray short at an earlier failure
            ' surface.
            ComAnalysis.IERRAY(1) = 0
            ComAnalysis.IERRAY(2) = 0
            For flag As Integer = 0 To DEFINI.Msurf
                For flag1 As Integer = 0 To 12
                    DEFINI.DataMemory(flag, flag1) = object1(flag, flag1)
                Next
            Next
            If (ComAnalysis.ChiefRayPlotFlag = 1) Then
                PlotSingleRay1(K0, 1, nn)
            End If
            If (nn <> 0) Then
                GoTo ErrorFinal
            End If
L023:
            ComAnalysis.RayInterFace = K3
        Next
        ' At a normal exit, RayInterFace and EntPupil are put back and the cursor is restored;
        ' ErrorFinal does the same.
        ComAnalysis.RayInterFace = ComAnalysis.tempRayInterFace
        ComAnalysis.EntPupil = ENP
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrorFinal:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        RayInterFace = ComAnalysis.tempRayInterFace
        EntPupil = ENP
    End Sub

    ''' <summary>
    ''' Lays out DrawQ below the top 31 pixels and writes its text: the first 60 characters of
    ''' LensHeadder at the top, and along the bottom the E.F.L., the aperture value chosen by
    ''' SysApertureSpec and the Gaussian image height, in English or Japanese. Every value uses the
    ''' same number format rule. An error is reported by message after the image has been cleared,
    ''' so only what was drawn before it stays.
    ''' </summary>
    Private Sub DrawBaseQ()
        DrawQ.Top = 31
        DrawQ.Left = 0
        Dim temp As Double
        DrawQ.Width = Me.ClientRectangle.Width
        DrawQ.Height = Me.ClientRectangle.Height - 31
        ' A new bitmap is made only when there is none, or when the box size changed while both
        ' sides are above 0. A collapsed box therefore keeps its old image rather than asking
        ' Bitmap for a zero size, which Bitmap rejects.
        If (DrawQ.Image Is Nothing) OrElse ((DrawQ.Image.Width <> DrawQ.ClientRectangle.Width Or DrawQ.Image.Height <> DrawQ.ClientRectangle.Height) And DrawQ.ClientRectangle.Width > 0 And DrawQ.ClientRectangle.Height > 0) Then
            DrawQ.Image = New Bitmap(DrawQ.ClientRectangle.Width, DrawQ.ClientRectangle.Height)
        End If
        Dim dd As Graphics
        dd = Graphics.FromImage(DrawQ.Image)
        Dim f1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim b1 As New SolidBrush(Color.Black)
        Dim siz As New SizeF(0, 0)
        ' The handler is set only after dd exists, so L999 can always dispose it.
        On Error GoTo L999
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        dd.Clear(Color.White)
        Dim MS As String
        ' Mid$ returns the whole header when it is shorter than 60 characters.
        MS = Mid$(LensHeadder, 1, 60)
        Dim hText As Double
        Dim xx, yy As Single
        Dim ValueS As String

        siz = dd.MeasureString(MS, f1)
        temp = siz.Width
        hText = siz.Height
        ' The header is placed in text-height units: half a line in and a tenth of a line down.
        ' Example: a height of 14 gives x = 7 and y = 1.4.
        xx = hText * 0.5
        yy = hText * 0.1
        dd.DrawString(MS, f1, Brushes.Black, xx, yy)
        Dim vv As Double
        vv = SysEFL
        ' Format rule used for every value on this strip: 0 gives 0.000, a magnitude of 1000 or
        ' more or of 0.001 or less uses exponent form, and anything else gets three decimals.
        ' Examples: 2500 gives 2.500E+03, 0.0005 gives 5.000E-04 and 12.3456 gives 12.346.
        If (vv = 0.0#) Then
            ValueS = VB6.Format(vv, "0.000")
        ElseIf (Math.Abs(vv) >= 1000.0# Or Math.Abs(vv) <= 0.001) Then
            ValueS = VB6.Format(vv, "0.000E+00")
        Else
            ValueS = VB6.Format(vv, "0.000")
        End If
        ' The value line sits 1.1 text heights above the bottom edge. Example: a DrawQ height of
        ' 200 and a text height of 14 give y = 184.6.
        yy = DrawQ.Height - hText * 1.1
        xx = hText * 0.5
        If (Language = "ENG") Then
            ValueS = "E.F.L. = " & ValueS
        Else
            ValueS = "焦点距離＝" & ValueS
        End If
        siz = dd.MeasureString(ValueS, f1)
        temp = siz.Width
        dd.DrawString(ValueS, f1, Brushes.Black, xx, yy)
        ' xx advances by the width of the text just drawn, so the next value follows it on the
        ' same line.
        xx = xx + temp

        ' SysApertureSpec values 1 to 4 pick SAY1, ObjNA, ImgNA or FNBY; any other value leaves vv
        ' at SysEFL and draws no label in the branches below.
        If (ComAnalysis.SysApertureSpec = 1) Then
            vv = ComAnalysis.SAY1
        ElseIf (ComAnalysis.SysApertureSpec = 2) Then
            vv = ComAnalysis.ObjNA
        ElseIf (ComAnalysis.SysApertureSpec = 3) Then
            vv = ComAnalysis.ImgNA
        ElseIf (ComAnalysis.SysApertureSpec = 4) Then
            vv = ComAnalysis.FNBY
        End If
        If (vv = 0.0#) Then
            ValueS = VB6.Format(vv, "0.000")
        ElseIf (Math.Abs(vv) >= 1000.0# Or Math.Abs(vv) <= 0.001) Then
            ValueS = VB6.Format(vv, "0.000E+00")
        Else
            ValueS = VB6.Format(vv, "0.000")
        End If
        If (Language = "ENG") Then
            If (ComAnalysis.SysApertureSpec = 1) Then
                ValueS = " Ent Beam Rad = " & ValueS
                dd.DrawString(ValueS, f1, Brushes.Black, xx, yy)
            ElseIf (ComAnalysis.SysApertureSpec = 2) Then
                ValueS = "   Obj NA = " & ValueS
                dd.DrawString(ValueS, f1, Brushes.Black, xx, yy)
            ElseIf (ComAnalysis.SysApertureSpec = 3) Then
                ValueS = " Img NA = " & ValueS
                dd.DrawString(ValueS, f1, Brushes.Black, xx, yy)
            ElseIf (ComAnalysis.SysApertureSpec = 4) Then
                ValueS = "  F# = " & ValueS
                dd.DrawString(ValueS, f1, Brushes.Black, xx, yy)
            End If
        Else
            If (ComAnalysis.SysApertureSpec = 1) Then
                ValueS = "  入射光束半径＝" & ValueS
                dd.DrawString(ValueS, f1, Brushes.Black, xx, yy)
            ElseIf (ComAnalysis.SysApertureSpec = 2) Then
                ValueS = "  物体側NA＝" & ValueS
                dd.DrawString(ValueS, f1, Brushes.Black, xx, yy)
            ElseIf (ComAnalysis.SysApertureSpec = 3) Then
                ValueS = "  像側NA＝" & ValueS
                dd.DrawString(ValueS, f1, Brushes.Black, xx, yy)
            ElseIf (ComAnalysis.SysApertureSpec = 4) Then
                ValueS = "  F値＝" & ValueS
                dd.DrawString(ValueS, f1, Brushes.Black, xx, yy)
            End If
        End If

        ' The aperture text width sets where the image-height value starts.
        siz = dd.MeasureString(ValueS, f1)
        temp = siz.Width
        dd.DrawString(ValueS, f1, Brushes.Black, xx, yy)
        xx = xx + temp

        ' The image-height value comes from ComAnalysis.ImgHT and follows the same format rule.
        vv = ComAnalysis.ImgHT
        If (vv = 0.0#) Then
            ValueS = VB6.Format(vv, "0.000")
        ElseIf (Math.Abs(vv) >= 1000.0# Or Math.Abs(vv) <= 0.001) Then
            ValueS = VB6.Format(vv, "0.000E+00")
        Else
            ValueS = VB6.Format(vv, "0.000")
        End If
        If (Language = "ENG") Then
            ValueS = " Gauss Im Ht =" & ValueS
        Else
            ValueS = "  ガウス像高＝" & ValueS
        End If
        dd.DrawString(ValueS, f1, Brushes.Black, xx, yy)
        xx = xx + temp
        dd.Dispose()
        DrawQ.Invalidate()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' Error 6 is the Visual Basic overflow error and gets its own message; any other error shows its
' number.
L999:
        dd.Dispose()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If (Language = "ENG") Then
            If (Err.Number = 6) Then
                MsgBox("Over flow  (LensDrawG --DrawBase)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("（LensDrawG --DrawBase）Error#" & Err.Number, MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        Else
            If (Err.Number = 6) Then
                MsgBox("オーバーフローしました。（LensDrawG --DrawBase)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("（LensDrawG --DrawBase）エラー #" & Err.Number, MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fixes the drawing window for every later step: DrawP's layout and bitmap, the CLAPforPLot
    ''' height of each surface, the running positions in Thz, the bounds as_xdmin to as_xdmax and
    ''' as_ydmin to as_ydmax, the scales as_xsca and as_ysca, and the origin as_xzero and as_yzero.
    ''' It then clears the image and draws the dashed axis and the scale bar with its length label.
    ''' When LenSca is 0 it stores the fitted bar length in LenSca and LenScaOrigin, so every later
    ''' call takes the fixed-scale branch.
    ''' </summary>
    Private Sub DrawBase()
        Dim K0 As Integer
        Dim Ys1 As Double
        Dim Ys2 As Double
        Dim DXYZP As Double
        Dim KK0 As Integer
        Dim K1 As Integer
        Dim Ymax As Double
        Dim ClapMax As Double
        Dim XP0 As Double
        Dim YP0 As Double
        Dim XP2 As Double
        Dim YP2 As Double
        Dim XP3 As Double
        Dim YP3 As Double
        Dim YFLag As Double
        Dim XFLAG As Double
        Dim YP4 As Double
        Dim DX As Double
        Dim K2 As Integer
        Dim YScanChar As String
        Dim wY As Double
        Dim hY As Double
        Dim XScanZero As Double
        Dim YScanZero As Double
        Dim XScanTerm As Double
        Dim YScanTerm As Double
        Dim YP11 As Double
        Dim YP12 As Double
        Dim xx, yy1 As Single
        Dim nowt, fort As Single

        ' DrawP leaves 62 pixels above and 31 below; LensDrawG_Load sets the same layout.
        DrawP.Top = 62
        DrawP.Left = 0
        DrawP.Width = Me.ClientRectangle.Width
        DrawP.Height = Me.ClientRectangle.Height - 93
        ' The bitmap is made when the box has none or its size no longer matches, then reused.
        ' Each redraw clears and repaints it, and DrawEachSurf and PlotSingleRay1 draw onto the
        ' same image.
        If (DrawP.Image Is Nothing) OrElse ((DrawP.Image.Width <> DrawP.ClientRectangle.Width Or DrawP.Image.Height <> DrawP.ClientRectangle.Height) And DrawP.ClientRectangle.Width > 0 And DrawP.ClientRectangle.Height > 0) Then
            DrawP.Image = New Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
        End If
        Dim gh As Graphics
        gh = Graphics.FromImage(DrawP.Image)
        Dim f1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim b1 As New SolidBrush(Color.Black)
        Dim siz As New SizeF(0, 0)
        On Error GoTo L999
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        'Form のサイズに対する描画領域サイズの換算
        DEFINI.as_xzero = DrawP.Width * 0.1 + as_xzero_move 'x軸原点:X=0→as_xzero
        ' as_yzero is provisional here and is recomputed once as_ysca is known.
        DEFINI.as_yzero = DrawP.Height * 0.9 + as_yzero_move 'y軸原点:Y=0→as_yzero
        ' A start surface of 0 is moved to 1 in the shared LenStaSurf, so surface 0 is never
        ' drawn.
        KK0 = LenStaSurf
        If (KK0 = 0) Then
            LenStaSurf = 1
        End If
        ' Each surface's drawing height is its Clap value, or |Rd(K0)| when SAGZ sets its last
        ' argument to 1 at that height. ClapMax keeps the largest height and later sets the y
        ' bounds.
        ClapMax = DEFINI.Clap(LenStaSurf)
        For K0 = LenStaSurf To LenEndSurf
            YFLag = DEFINI.Clap(K0)
            ' Only the flag returned in K2 is used; the value returned in XFLAG is not read.
            Call SAGZ(K0, YFLag, 0.0#, XFLAG, K2)
            If (K2 = 1) Then
                YFLag = Math.Abs(DEFINI.Rd(K0))
            End If
            CLAPforPLot(K0) = YFLag
            If (ClapMax < YFLag) Then
                ClapMax = YFLag '有効径の最大値
            End If
        Next
        ' When the range ends at Msurf - 1, surface Msurf's Clap value is also stored and may
        ' raise ClapMax.
        If (LenEndSurf = DEFINI.Msurf - 1) Then
            CLAPforPLot(DEFINI.Msurf) = DEFINI.Clap(DEFINI.Msurf)
            If (ClapMax < CLAPforPLot(DEFINI.Msurf)) Then
                ClapMax = CLAPforPLot(DEFINI.Msurf) '有効径の最大値
            End If
        End If
        ' For each neighbouring pair where |Rn(K0, 1)| differs from 1 by more than 1e-7, with
        ' cv(K0) at 0 or more and cv(K0 + 1) at 0 or less, the second height is raised to the
        ' first when it is smaller, so both are drawn to the same edge. Example: heights 10 and 8
        ' become 10 and 10; heights 8 and 10 stay as they are.
        For K0 = LenStaSurf To LenEndSurf - 1
            If (Math.Abs(Math.Abs(DEFINI.Rn(K0, 1)) - 1.0#) <= 0.0000001) Then
                Continue For
            End If
            Ys1 = CLAPforPLot(K0)
            Ys2 = CLAPforPLot(K0 + 1)
            If (0.0# <= DEFINI.cv(K0) And DEFINI.cv(K0 + 1) <= 0.0#) Then
                If (Ys1 >= Ys2) Then
                    CLAPforPLot(K0 + 1) = Ys1
                End If
            End If
        Next
        ' Thz holds each surface's position as a running sum of Th from the start surface, which
        ' sits at 0. XP0 and K1 keep the largest position and its surface, YP0 and KK0 the
        ' smallest, both starting at the start surface. Example: Th values of 5, -2 and 10 give
        ' positions 0, 5, 3 and 13, so XP0 = 13 at the fourth surface and YP0 = 0 at the first.
        DXYZP = 0.0#
        XP0 = 0.0#
        YP0 = 0.0#
        KK0 = LenStaSurf
        K1 = LenStaSurf
        Thz(LenStaSurf) = 0.0#
        For K0 = LenStaSurf To LenEndSurf - 1
            DXYZP = DXYZP + DEFINI.Th(K0)
            Thz(K0 + 1) = DXYZP
            If (XP0 < DXYZP) Then
                XP0 = DXYZP
                K1 = K0 + 1
            End If
            If (DXYZP < YP0) Then
                YP0 = DXYZP
                KK0 = K0 + 1
            End If
        Next
        ' The object-side stretch is LenBeforeU when nonzero, else half the first surface's
        ' height; when drawing starts at surface 1 it becomes |Th(0)| if that is below 2000 and
        ' ClapMax otherwise. Example: |Th(0)| = 50 gives 50, while 1e10 gives ClapMax.
        LenBefore = LenBeforeU
        If (LenBeforeU = 0) Then
            Ymax = CLAPforPLot(LenStaSurf)
            LenBefore = Ymax * 0.5 '表示長さ
            YFLag = 2000
            If (LenStaSurf = 1 And Math.Abs(DEFINI.Th(0)) < YFLag) Then
                LenBefore = Math.Abs(DEFINI.Th(0))
            ElseIf (LenStaSurf = 1 And Math.Abs(DEFINI.Th(0)) >= YFLag) Then
                LenBefore = ClapMax
            End If
        End If
        ' The image-side stretch is LenAfterU when nonzero, else half the last surface's height,
        ' replaced by |Th(Msurf - 1)| when the range ends at Msurf - 1 and that value is below
        ' 1e8.
        LenAfter = LenAfterU
        If (LenAfterU = 0) Then
            Ymax = CLAPforPLot(LenEndSurf)
            LenAfter = Ymax * 0.5 '表示長さ
            YFLag = 100000000.0#
            If (LenEndSurf = DEFINI.Msurf - 1) Then
                If (Math.Abs(DEFINI.Th(DEFINI.Msurf - 1)) < YFLag) Then
                    LenAfter = Math.Abs(DEFINI.Th(DEFINI.Msurf - 1))
                End If
            End If
        End If
        ' The x bounds start at the surface span and grow by LenBefore on the side Th(LenStaSurf -
        ' 1) points to, but only by as much as the stretch reaches past the outermost surface.
        ' Example with Th(LenStaSurf - 1) of 0 or more and the leftmost surface at -8: LenBefore =
        ' 5 gives 0 - 5 + 8 = 3, so no change; LenBefore = 10 gives -2 and as_xdmin = -10.
        DEFINI.as_xdmin = YP0
        DEFINI.as_xdmax = XP0
        If (DEFINI.Th(LenStaSurf - 1) >= 0.0# And KK0 = LenStaSurf) Then
            DEFINI.as_xdmin = DEFINI.as_xdmin - Math.Abs(LenBefore) '描画する物体側の長さ
        ElseIf (DEFINI.Th(LenStaSurf - 1) >= 0.0#) Then
            Ymax = Thz(LenStaSurf) - Math.Abs(LenBefore) - Thz(KK0)
            If (Ymax > 0) Then   '描画する最初の面は物体面から'Lensbefore' の長さより小さいことがたまにあるため
                DEFINI.as_xdmin = DEFINI.as_xdmin
            Else
                DEFINI.as_xdmin = DEFINI.as_xdmin + Ymax
            End If
        ElseIf (DEFINI.Th(LenStaSurf - 1) < 0.0# And K1 = LenStaSurf) Then
            DEFINI.as_xdmax = DEFINI.as_xdmax + Math.Abs(LenBefore)
        ElseIf (DEFINI.Th(LenStaSurf - 1) < 0.0#) Then
            Ymax = Math.Abs(LenBefore) + Thz(LenStaSurf) - Thz(K1)
            If (Ymax > 0) Then   '描画する最初の面は物体面から'Lensbefore' の長さより小さいことがたまにあるため
                DEFINI.as_xdmax = DEFINI.as_xdmax + Ymax
            Else
                DEFINI.as_xdmax = DEFINI.as_xdmax
            End If
        End If
        ' The image end follows the same rule with LenAfter and Th(LenEndSurf): a non-negative
        ' value extends as_xdmax and a negative one extends as_xdmin, each only by the amount the
        ' stretch passes the outermost surface.
        If (DEFINI.Th(LenEndSurf) >= 0.0# And K1 = LenEndSurf) Then
            DEFINI.as_xdmax = DEFINI.as_xdmax + Math.Abs(LenAfter) '描画する終面像側の長さ
        ElseIf (DEFINI.Th(LenEndSurf) >= 0.0#) Then
            Ymax = Thz(LenEndSurf) + Math.Abs(LenAfter) - Thz(K1)
            If (Ymax > 0) Then   '描画する最終面は物体面から'LenAfter' の長さより小さいことがたまにあるため
                DEFINI.as_xdmax = DEFINI.as_xdmax + Ymax
            Else
                DEFINI.as_xdmax = DEFINI.as_xdmax
            End If
        ElseIf (DEFINI.Th(LenEndSurf) < 0.0# And KK0 = LenEndSurf) Then
            DEFINI.as_xdmin = DEFINI.as_xdmin - Math.Abs(LenAfter)
        ElseIf (DEFINI.Th(LenEndSurf) < 0.0#) Then
            Ymax = Thz(LenEndSurf) - Math.Abs(LenAfter) - Thz(KK0)
            If (Ymax > 0) Then   '描画する終面は物体面から東'LenAfter' の長さより小さいことがたまにあるため
                DEFINI.as_xdmin = DEFINI.as_xdmin
            Else
                DEFINI.as_xdmin = DEFINI.as_xdmin + Ymax
            End If
        End If

        ' The y bounds are symmetric about 0 at plus and minus ClapMax.
        Ymax = ClapMax
        DEFINI.as_ydmax = Ymax
        DEFINI.as_ydmin = -DEFINI.as_ydmax
        ' In the auto fit, x may use 80% of the width and y 90% of the height, each multiplied by
        ' DrawScaleFactor; a zero span leaves that axis at a scale of 1 before the smaller scale
        ' is chosen.
        If (LenSca = 0.0#) Then
            DEFINI.as_xsca = 1.0# 'x方向の縮尺(画面座標点/レンズデータ長さ)
            If (DEFINI.as_xdmax - DEFINI.as_xdmin <> 0.0#) Then
                DEFINI.as_xsca = DrawP.Width * 0.8 / (DEFINI.as_xdmax - DEFINI.as_xdmin) * DrawScaleFactor
            End If
            DEFINI.as_ysca = 1.0# 'y方向の縮尺(画面座標点/レンズデータ長さ)
            If (DEFINI.as_ydmax - DEFINI.as_ydmin <> 0.0#) Then
                DEFINI.as_ysca = DrawP.Height * 0.9 / (DEFINI.as_ydmax - DEFINI.as_ydmin) * DrawScaleFactor
            End If
            ' Both axes get the smaller of the two fits so shapes keep their proportions and stay
            ' within their 80% or 90% share. Example: an x fit of 4 and a y fit of 11.25 give 4
            ' for both.
            If (DEFINI.as_ysca > DEFINI.as_xsca) Then
                DEFINI.as_ysca = DEFINI.as_xsca
            Else
                DEFINI.as_xsca = DEFINI.as_ysca
            End If
        Else
            ' Fixed scale: a length of LenSca spans a tenth of 80% of the width. Example: width
            ' 500 and LenSca 20 give 400 / 200 = 2 pixels per unit, the same in y.
            DEFINI.as_xsca = DrawP.Width * 0.8 / (LenSca * 10.0#) * DrawScaleFactor '※LenScaは長さ(mm)単位
            DEFINI.as_ysca = DEFINI.as_xsca
        End If
        ' as_yzero is the screen y of as_ydmin, set so the y span is centred in DrawP, plus the
        ' vertical pan. Example: height 400, ClapMax 20 and as_ysca 4 give a span of 160 pixels
        ' and as_yzero = 200 + 80 = 280, with the axis at 200.
        DEFINI.as_yzero = DrawP.Height * 0.5 + (DEFINI.as_ydmax - DEFINI.as_ydmin) * DEFINI.as_ysca * 0.5 + as_yzero_move   'y軸原点:Y=0→as_yzero
        gh.Clear(Color.White)
        Dim p1 As New Pen(Color.Black)
        p1.Width = 1
        p1.DashStyle = Drawing2D.DashStyle.Dash
        ' The dashed axis runs across the full x span at the middle of the y span.
        XP2 = DEFINI.as_xzero
        XP3 = DEFINI.as_xzero + (DEFINI.as_xdmax - DEFINI.as_xdmin) * DEFINI.as_xsca
        YP2 = DEFINI.as_yzero
        YP3 = DEFINI.as_yzero - (DEFINI.as_ydmax - DEFINI.as_ydmin) * DEFINI.as_ysca
        YP4 = (YP2 + YP3) * 0.5
        gh.DrawLine(p1, CType(XP2, Single), CType(YP4, Single), CType(XP3, Single), CType(YP4, Single))
        ' Scale-bar length DX. In the auto fit it is a tenth of the x span divided by
        ' DrawScaleFactor, saved as LenSca and LenScaOrigin. With a fixed scale it is LenSca
        ' divided by DrawScaleFactor and saved back, which is how a zoom survives. Example: LenSca
        ' 10 at a factor of 1.2 draws at 1.2 times the old scale and leaves LenSca = 8.333; the
        ' next redraw at factor 1 gives 0.8 × width / 83.33, the same zoomed scale.
        If (LenSca = 0.0#) Then
            DX = (DEFINI.as_xdmax - DEFINI.as_xdmin) * 0.1 / DrawScaleFactor
            ComAnalysis.LenSca = DX
            ComAnalysis.LenScaOrigin = ComAnalysis.LenSca
        Else
            ComAnalysis.LenSca = ComAnalysis.LenSca / DrawScaleFactor 'LenScaは長さ単位mm
            DX = ComAnalysis.LenSca
        End If
        ' The bar label follows the strip's format rule, except that exponent form starts below
        ' 0.001 rather than at it; LSet pads the label to 10 characters.
        If (DX = 0) Then
            YScanChar = VB6.Format(DX, "0.000")
        ElseIf (Math.Abs(DX) >= 1000.0# Or Math.Abs(DX) < 0.001) Then
            YScanChar = VB6.Format(DX, "0.000E+00")
        Else
            YScanChar = VB6.Format(DX, "0.000")
        End If
        YScanChar = LSet(YScanChar, 10)
        siz = gh.MeasureString(YScanChar, f1)
        wY = siz.Width
        hY = siz.Height
        ' Label and bar sit in the lower right, placed in text-height units: the label 3.1 heights
        ' up, the bar 1.5 heights up and DX × as_xsca pixels long, and the end ticks from 1.2 to
        ' 1.9 heights up.
        XScanZero = DrawP.Width - wY - hY * 6.0#
        YScanZero = DrawP.Height - hY * 3.1
        xx = XScanZero
        yy1 = YScanZero
        gh.DrawString(YScanChar, f1, Brushes.Black, xx, yy1) 'レンズデータ描画長さ
        XScanTerm = XScanZero + DX * DEFINI.as_xsca
        YScanZero = DrawP.Height - hY * 1.5
        YScanTerm = YScanZero
        Dim p2 As New Pen(Color.Black)
        p2.Width = 1
        p2.DashStyle = Drawing2D.DashStyle.Solid
        xx = XScanZero
        yy1 = YScanZero
        nowt = XScanTerm
        fort = YScanTerm
        gh.DrawLine(p2, xx, yy1, nowt, fort)

        YP11 = DrawP.Height - hY * 1.2
        YP12 = DrawP.Height - hY * 1.9
        xx = XScanZero
        yy1 = YP11
        nowt = XScanZero
        fort = YP12
        gh.DrawLine(p2, xx, yy1, nowt, fort)

        xx = XScanTerm
        yy1 = YP11
        nowt = XScanTerm
        fort = YP12
        gh.DrawLine(p2, xx, yy1, nowt, fort)
        gh.Dispose()
        DrawP.Invalidate()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' Same error messages as DrawBaseQ; the image keeps whatever was drawn before the error.
L999:
        gh.Dispose()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        If (Language = "ENG") Then
            If (Err.Number = 6) Then
                MsgBox("Over flow  (LensDrawG --DrawBase)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("（LensDrawG --DrawBase）Error#" & Err.Number, MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        Else
            If (Err.Number = 6) Then
                MsgBox("オーバーフローしました。（LensDrawG --DrawBase)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("（LensDrawG --DrawBase）エラー #" & Err.Number, MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws surface j onto DrawP's bitmap at screen x xs0, with ys0 the screen y of the axis.
    ''' Surface Msurf becomes a solid pair of verticals and a dotted pair Th(Msurf) further on.
    ''' Rd(j) = 0 with IASPV(j) = 0 becomes straight verticals, and any other surface a mirrored
    ''' profile of 100 steps built from SAGZ offsets. Where a neighbour is paired with it, edge
    ''' lines join the two at the larger height. Errors end without a message at L999.
    ''' </summary>
    Private Sub DrawEachSurf(ByRef jsurf As Object, ByRef xs0 As Object, ByRef ys0 As Object)
        Dim j As Integer
        Dim ys As Double
        Dim yc As Double
        Dim YP0 As Double
        Dim YP1 As Double
        Dim XP4 As Double
        Dim PITCH As Double
        Dim xs As Double
        Dim rr As Double
        Dim YP2 As Double
        Dim YP3 As Double
        Dim YP6 As Double
        Dim YP7 As Double
        Dim YP8 As Double
        Dim YP9 As Double
        Dim XP5 As Double
        Dim XP6 As Double
        Dim XP8 As Double
        Dim K1 As Integer
        Dim ZZ As Double
        Dim DummytY As Double
        Dim DummytX As Double
        Dim k As Integer
        Dim xx, yy1, nowt, fort As Single

        ' When DrawBase has not made a bitmap, one is made here, sized to DrawP's client area.
        If (DrawP.Image Is Nothing) Then
            DrawP.Image = New Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
        End If
        Dim gh As Graphics
        gh = Graphics.FromImage(DrawP.Image)
        Dim f1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim b1 As New SolidBrush(Color.Black)
        Dim siz As New SizeF(0, 0)
        ' The ByRef Object arguments are copied into typed locals; xs then moves along the profile
        ' while xs0 stays untouched.
        xs = CType(xs0, Double)
        ys = CType(ys0, Double)
        j = CType(jsurf, Short)
        PITCH = DEFINI.Rd(j)
        On Error GoTo L999
        Dim p1 As New Pen(Color.Black, 1)
        Dim p3 As New Pen(Color.Black, 3)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Surface Msurf: solid verticals of plus and minus CLAPforPLot(Msurf) at xs, then dotted
        ' ones Th(Msurf) × as_xsca further along.
        If (j = DEFINI.Msurf) Then
            yc = CLAPforPLot(j)
            YP8 = ys - yc * DEFINI.as_ysca
            xx = CType(xs, Single)
            yy1 = CType(ys, Single)
            nowt = CType(xs, Single)
            fort = CType(YP8, Single)
            gh.DrawLine(Pens.Black, xx, yy1, nowt, fort)
            YP9 = ys + yc * DEFINI.as_ysca
            xx = CType(xs, Single)
            yy1 = CType(ys, Single)
            nowt = CType(xs, Single)
            fort = CType(YP9, Single)
            gh.DrawLine(Pens.Black, xx, yy1, nowt, fort)
            PITCH = DEFINI.Th(DEFINI.Msurf)
            xs = xs + PITCH * DEFINI.as_xsca
            Dim p2 As New Pen(Color.Black)
            p2.Width = 1
            p2.DashStyle = Drawing2D.DashStyle.Dot
            gh.DrawLine(p2, xx, yy1, nowt, fort)
            xx = CType(xs, Single)
            yy1 = CType(ys, Single)
            nowt = CType(xs, Single)
            fort = CType(YP8, Single)
            gh.DrawLine(p2, xx, yy1, nowt, fort)
            YP9 = ys + yc * DEFINI.as_ysca
            xx = CType(xs, Single)
            yy1 = CType(ys, Single)
            nowt = CType(xs, Single)
            fort = CType(YP9, Single)
            gh.DrawLine(p2, xx, yy1, nowt, fort)
        ElseIf (PITCH = 0.0# And DEFINI.IASPV(j) = 0) Then   '平行平面の描画
            XP4 = xs
            ' Paired with the next surface: the height yc is the larger of the two, and lines run
            ' from ±COBS(j) out to ±yc, 3 pixels wide when LDhilight is 1 and j is LDrow,
            ' otherwise 1. When this surface is not the taller one, horizontal edges join it to
            ' the next surface at Th(j) plus that surface's SAGZ offset at yc.
            If (Math.Abs(Math.Abs(DEFINI.Rn(j, 1)) - 1.0#) > 0.0000001) Then
                YP0 = CLAPforPLot(j)
                YP1 = CLAPforPLot(j + 1)
                yc = YP0
                If (YP0 < YP1) Then
                    yc = YP1
                End If
                YP6 = ys - DEFINI.COBS(j) * DEFINI.as_ysca
                YP8 = ys - yc * DEFINI.as_ysca
                xx = CType(xs, Single)
                yy1 = CType(YP6, Single)
                nowt = CType(XP4, Single)
                fort = CType(YP8, Single)
                If (LDhilight = 1 And j = LDrow) Then
                    gh.DrawLine(p3, xx, yy1, nowt, fort)
                Else
                    gh.DrawLine(p1, xx, yy1, nowt, fort)
                End If
                YP3 = YP8
                If (YP0 <= YP1) Then
                    Call SAGZ(j + 1, yc, 0.0#, ZZ, K1)
                    XP5 = xs + (DEFINI.Th(j) + ZZ) * DEFINI.as_xsca
                    xx = CType(xs, Single)
                    yy1 = CType(YP3, Single)
                    nowt = CType(XP5, Single)
                    fort = CType(YP8, Single)
                    gh.DrawLine(Pens.Black, xx, yy1, nowt, fort)
                End If
                YP6 = ys + DEFINI.COBS(j) * DEFINI.as_ysca
                YP9 = ys + yc * DEFINI.as_ysca
                xx = CType(xs, Single)
                yy1 = CType(YP6, Single)
                nowt = CType(XP4, Single)
                fort = CType(YP9, Single)
                If (LDhilight = 1 And j = LDrow) Then
                    gh.DrawLine(p3, xx, yy1, nowt, fort)
                Else
                    gh.DrawLine(p1, xx, yy1, nowt, fort)
                End If
                YP2 = YP9
                If (YP0 <= YP1) Then
                    xx = CType(xs, Single)
                    yy1 = CType(YP2, Single)
                    nowt = CType(XP5, Single)
                    fort = CType(YP9, Single)
                    gh.DrawLine(Pens.Black, xx, yy1, nowt, fort)
                End If
            ElseIf (Math.Abs(Math.Abs(DEFINI.Rn(j - 1, 1)) - 1.0#) > 0.0000001) Then
                YP0 = CLAPforPLot(j - 1)
                YP1 = CLAPforPLot(j)
                yc = YP1
                If (YP0 >= YP1) Then
                    yc = YP0
                End If
                YP6 = ys - DEFINI.COBS(j) * DEFINI.as_ysca
                YP8 = ys - yc * DEFINI.as_ysca
                xx = CType(xs, Single)
                yy1 = CType(YP6, Single)
                nowt = CType(XP4, Single)
                fort = CType(YP8, Single)
                If (LDhilight = 1 And j = LDrow) Then
                    gh.DrawLine(p3, xx, yy1, nowt, fort)
                Else
                    gh.DrawLine(p1, xx, yy1, nowt, fort)
                End If
                YP3 = YP8
                If (YP0 >= YP1) Then
                    Call SAGZ(j - 1, yc, 0.0#, ZZ, K1)
                    XP6 = xs + (-DEFINI.Th(j - 1) + ZZ) * DEFINI.as_xsca
                    xx = CType(xs, Single)
                    yy1 = CType(YP3, Single)
                    nowt = CType(XP6, Single)
                    fort = CType(YP8, Single)
                    gh.DrawLine(Pens.Black, xx, yy1, nowt, fort)
                End If
                YP6 = ys + DEFINI.COBS(j) * DEFINI.as_ysca
                YP9 = ys + yc * DEFINI.as_ysca
                xx = CType(xs, Single)
                yy1 = CType(YP6, Single)
                nowt = CType(XP4, Single)
                fort = CType(YP9, Single)
                If (LDhilight = 1 And j = LDrow) Then
                    gh.DrawLine(p3, xx, yy1, nowt, fort)
                Else
                    gh.DrawLine(p1, xx, yy1, nowt, fort)
                End If
                YP2 = YP9
                If (YP0 >= YP1) Then
                    xx = CType(xs, Single)
                    yy1 = CType(YP2, Single)
                    nowt = CType(XP6, Single)
                    fort = CType(YP9, Single)
                    gh.DrawLine(Pens.Black, xx, yy1, nowt, fort)
                End If
            Else
                ' Unpaired: plain lines run from the axis out to ±CLAPforPLot(j).
                yc = CLAPforPLot(j)
                YP8 = ys - yc * DEFINI.as_ysca
                xx = CType(xs, Single)
                yy1 = CType(ys, Single)
                nowt = CType(XP4, Single)
                fort = CType(YP8, Single)
                If (LDhilight = 1 And j = LDrow) Then
                    gh.DrawLine(p3, xx, yy1, nowt, fort)
                Else
                    gh.DrawLine(p1, xx, yy1, nowt, fort)
                End If
                YP9 = ys + yc * DEFINI.as_ysca
                xx = CType(xs, Single)
                yy1 = CType(ys, Single)
                nowt = CType(XP4, Single)
                fort = CType(YP9, Single)
                If (LDhilight = 1 And j = LDrow) Then
                    gh.DrawLine(p3, xx, yy1, nowt, fort)
                Else
                    gh.DrawLine(p1, xx, yy1, nowt, fort)
                End If
            End If
        Else
            ' Curved surface paired with the next one; YP7 is this surface's SAGZ offset at its
            ' own height. If the next surface is at least as tall and the offset has the same sign
            ' as Th(j), the profile is extended to the next height; otherwise a vertical step at
            ' the edge reaches the next height. If this surface is taller, the step is drawn at
            ' the next surface. Edges then join both at the outer height. Example: heights 8 and
            ' 10 with as_ysca 4 give steps from 32 to 40 pixels off the axis.
            If (Math.Abs(Math.Abs(DEFINI.Rn(j, 1)) - 1.0#) > 0.0000001) Then
                YP0 = CLAPforPLot(j)
                YP1 = CLAPforPLot(j + 1)
                yc = YP0
                Call SAGZ(j, yc, 0.0#, YP7, K1)
                If (YP0 <= YP1) Then   '次がマイナス屈折パワー
                    If ((0.0# < DEFINI.Th(j)) And (YP7 > 0.0#)) Or ((DEFINI.Th(j) < 0.0#) And (YP7 < 0.0#)) Then
                        yc = YP1
                        Call SAGZ(j, yc, 0.0#, YP7, K1)
                        XP5 = xs + YP7 * DEFINI.as_xsca
                        YP8 = ys - yc * DEFINI.as_ysca
                        YP9 = ys + yc * DEFINI.as_ysca
                    Else
                        YP3 = ys - YP0 * DEFINI.as_ysca
                        YP8 = YP3 - (YP1 - YP0) * DEFINI.as_ysca
                        XP5 = xs + YP7 * DEFINI.as_xsca
                        xx = CType(XP5, Single)
                        yy1 = CType(YP3, Single)
                        nowt = CType(XP5, Single)
                        fort = CType(YP8, Single)
                        If (LDhilight = 1 And j = LDrow) Then
                            gh.DrawLine(p3, xx, yy1, nowt, fort)
                        Else
                            gh.DrawLine(p1, xx, yy1, nowt, fort)
                        End If
                        YP2 = ys + YP0 * DEFINI.as_ysca
                        YP9 = YP2 + (YP1 - YP0) * DEFINI.as_ysca
                        XP5 = xs + YP7 * DEFINI.as_xsca
                        xx = CType(XP5, Single)
                        yy1 = CType(YP2, Single)
                        nowt = CType(XP5, Single)
                        fort = CType(YP9, Single)
                        If (LDhilight = 1 And j = LDrow) Then
                            gh.DrawLine(p3, xx, yy1, nowt, fort)
                        Else
                            gh.DrawLine(p1, xx, yy1, nowt, fort)
                        End If
                    End If
                Else
                    YP3 = ys - YP1 * DEFINI.as_ysca
                    YP8 = ys - YP0 * DEFINI.as_ysca
                    YP2 = ys + YP1 * DEFINI.as_ysca
                    YP9 = ys + YP0 * DEFINI.as_ysca
                    XP5 = xs + YP7 * DEFINI.as_xsca
                    Call SAGZ(j + 1, YP1, 0.0#, ZZ, K1)
                    XP8 = xs + (DEFINI.Th(j) + ZZ) * DEFINI.as_xsca
                    xx = CType(XP8, Single)
                    yy1 = CType(YP3, Single)
                    nowt = CType(XP8, Single)
                    fort = CType(YP8, Single)
                    gh.DrawLine(Pens.Black, xx, yy1, nowt, fort)
                    xx = CType(XP8, Single)
                    yy1 = CType(YP2, Single)
                    nowt = CType(XP8, Single)
                    fort = CType(YP9, Single)
                    gh.DrawLine(Pens.Black, xx, yy1, nowt, fort)
                End If
                Call SAGZ(j + 1, YP1, 0.0#, ZZ, K1)
                XP8 = xs + (DEFINI.Th(j) + ZZ) * DEFINI.as_xsca
                xx = CType(XP5, Single)
                yy1 = CType(YP8, Single)
                nowt = CType(XP8, Single)
                fort = CType(YP8, Single)
                gh.DrawLine(Pens.Black, xx, yy1, nowt, fort)
                xx = CType(XP5, Single)
                yy1 = CType(YP9, Single)
                nowt = CType(XP8, Single)
                fort = CType(YP9, Single)
                gh.DrawLine(Pens.Black, xx, yy1, nowt, fort)
            ElseIf (Math.Abs(Math.Abs(DEFINI.Rn(j - 1, 1)) - 1.0#) > 0.0000001) Then
                YP0 = CLAPforPLot(j - 1)
                YP1 = CLAPforPLot(j)
                yc = YP1
                Call SAGZ(j, YP1, 0.0#, ZZ, K1)
                If (YP0 >= YP1) Then
                    If (0.0# < DEFINI.Th(j - 1) And ZZ < 0.0#) Or (DEFINI.Th(j - 1) < 0.0# And ZZ > 0.0#) Then
                        Call SAGZ(j, YP1, 0.0#, ZZ, K1)
                        XP8 = xs + ZZ * DEFINI.as_xsca
                        YP3 = ys + YP1 * DEFINI.as_ysca
                        YP8 = ys + YP0 * DEFINI.as_ysca
                        xx = CType(XP8, Single)
                        yy1 = CType(YP3, Single)
                        nowt = CType(XP8, Single)
                        fort = CType(YP8, Single)
                        If (LDhilight = 1 And j = LDrow) Then
                            gh.DrawLine(p3, xx, yy1, nowt, fort)
                        Else
                            gh.DrawLine(p1, xx, yy1, nowt, fort)
                        End If
                        YP2 = ys - YP1 * DEFINI.as_ysca
                        YP9 = ys - YP0 * DEFINI.as_ysca
                        xx = CType(XP8, Single)
                        yy1 = CType(YP2, Single)
                        nowt = CType(XP8, Single)
                        fort = CType(YP9, Single)
                        If (LDhilight = 1 And j = LDrow) Then
                            gh.DrawLine(p3, xx, yy1, nowt, fort)
                        Else
                            gh.DrawLine(p1, xx, yy1, nowt, fort)
                        End If
                    Else
                        YP3 = ys - YP1 * DEFINI.as_ysca
                        YP8 = YP3 - (YP0 - YP1) * DEFINI.as_ysca
                        XP8 = xs + ZZ * DEFINI.as_xsca
                        xx = CType(XP8, Single)
                        yy1 = CType(YP3, Single)
                        nowt = CType(XP8, Single)
                        fort = CType(YP8, Single)
                        If (LDhilight = 1 And j = LDrow) Then
                            gh.DrawLine(p3, xx, yy1, nowt, fort)
                        Else
                            gh.DrawLine(p1, xx, yy1, nowt, fort)
                        End If
                        YP2 = ys + YP1 * DEFINI.as_ysca
                        YP9 = YP2 + (YP0 - YP1) * DEFINI.as_ysca
                        XP8 = xs + ZZ * DEFINI.as_xsca
                        xx = CType(XP8, Single)
                        yy1 = CType(YP2, Single)
                        nowt = CType(XP8, Single)
                        fort = CType(YP9, Single)
                        If (LDhilight = 1 And j = LDrow) Then
                            gh.DrawLine(p3, xx, yy1, nowt, fort)
                        Else
                            gh.DrawLine(p1, xx, yy1, nowt, fort)
                        End If
                    End If
                    Call SAGZ(j - 1, YP0, 0.0#, YP7, K1)
                    XP5 = xs + (-DEFINI.Th(j - 1) + YP7) * DEFINI.as_xsca
                    xx = CType(XP5, Single)
                    yy1 = CType(YP8, Single)
                    nowt = CType(XP8, Single)
                    fort = CType(YP8, Single)
                    gh.DrawLine(Pens.Black, xx, yy1, nowt, fort)
                    xx = CType(XP5, Single)
                    yy1 = CType(YP9, Single)
                    nowt = CType(XP8, Single)
                    fort = CType(YP9, Single)
                    gh.DrawLine(Pens.Black, xx, yy1, nowt, fort)
                End If
            Else
                yc = CLAPforPLot(j)
            End If
            ' Profile: 100 equal steps of yc / 100 outward from the axis. Each point adds the
            ' change in SAGZ offset to the previous x, so step k sits at xs0 + offset(rr) ×
            ' as_xsca. Segments are mirrored above and below the axis and drawn only once rr
            ' reaches COBS(j). Example: yc = 10 gives steps of 0.1 up to 10, and with COBS(j) = 0
            ' every segment is drawn.
            YP0 = yc / 100.0#
            YP3 = ys
            YP2 = ys
            ZZ = DEFINI.Rd(j)
            rr = 0.0#
            DummytX = 0.0#
            For k = 1 To 100
                rr = rr + YP0
                Call SAGZ(j, rr, 0.0#, DummytY, K1)
                XP4 = xs + (DummytY - DummytX) * DEFINI.as_xsca
                YP8 = ys - rr * DEFINI.as_ysca
                YP9 = ys + rr * DEFINI.as_ysca
                If (rr >= DEFINI.COBS(j)) Then
                    xx = CType(xs, Single)
                    yy1 = CType(YP3, Single)
                    nowt = CType(XP4, Single)
                    fort = CType(YP8, Single)
                    If (LDhilight = 1 And j = LDrow) Then
                        gh.DrawLine(p3, xx, yy1, nowt, fort)
                    Else
                        gh.DrawLine(p1, xx, yy1, nowt, fort)
                    End If
                    xx = CType(xs, Single)
                    yy1 = CType(YP2, Single)
                    nowt = CType(XP4, Single)
                    fort = CType(YP9, Single)
                    If (LDhilight = 1 And j = LDrow) Then
                        gh.DrawLine(p3, xx, yy1, nowt, fort)
                    Else
                        gh.DrawLine(p1, xx, yy1, nowt, fort)
                    End If
                End If
                DummytX = DummytY
                xs = XP4
                YP3 = YP8
                YP2 = YP9
            Next
        End If
        gh.Dispose()
        DrawP.Invalidate()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' An error ends without a message; what was drawn stays and the box is repainted.
L999:
        gh.Dispose()
        DrawP.Invalidate()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Draws every surface from LenStaSurf to LenEndSurf at its screen position, then surface Msurf
    ''' when three conditions hold. CalcTTL returns in k2 the axial value that is mapped through
    ''' as_xdmin and as_xsca.
    ''' </summary>
    Private Sub DrawLensData()
        Dim XP1 As Double
        Dim YP As Double
        Dim j As Integer
        Dim yst As Double
        Dim yen As Double
        Dim xst As Double
        Dim xen As Double
        Dim dmid As Double
        Dim k2 As Double
        On Error GoTo L999
        yst = DEFINI.as_yzero
        yen = DEFINI.as_yzero - (DEFINI.as_ydmax - DEFINI.as_ydmin) * DEFINI.as_ysca
        xst = DEFINI.as_xzero
        xen = DEFINI.as_xzero + (DEFINI.as_xdmax - DEFINI.as_xdmin) * DEFINI.as_xsca
        dmid = (yst + yen) * 0.5
        For j = LenStaSurf To LenEndSurf
            CalcTTL(k2, LenStaSurf, j)
            XP1 = xst + (k2 - DEFINI.as_xdmin) * DEFINI.as_xsca
            ' Screen y of the axis, where data y is 0. Example: as_yzero 280, as_ydmin -20 and
            ' as_ysca 4 give 280 - 80 = 200.
            YP = DEFINI.as_yzero - (0.0# - DEFINI.as_ydmin) * DEFINI.as_ysca
            DrawEachSurf(j, XP1, YP)
        Next
        ' Surface Msurf is added only when the range ends at Msurf - 1, LenAfter is at least
        ' |Th(Msurf - 1)|, and its x falls within the drawn span. DrawBase sets LenAfter to
        ' exactly that value when it is below 1e8 and LenAfterU is 0.
        If (LenEndSurf <> DEFINI.Msurf - 1) Then
            Exit Sub
        End If
        If (ComAnalysis.LenAfter < Math.Abs(DEFINI.Th(DEFINI.Msurf - 1))) Then
            Exit Sub
        End If
        CalcTTL(k2, LenStaSurf, DEFINI.Msurf)
        XP1 = xst + (k2 - DEFINI.as_xdmin) * DEFINI.as_xsca
        YP = DEFINI.as_yzero - (0.0# - DEFINI.as_ydmin) * DEFINI.as_ysca
        If (XP1 > xen Or XP1 < xst) Then
            Exit Sub
        End If
        DrawEachSurf(DEFINI.Msurf, XP1, YP)
        Exit Sub
' Error 6, the overflow error, gets its own message; other errors show their number and
' description.
L999:
        If Language = "ENG" Then
            If Err.Number = 6 Then
                MsgBox("Over flow  (LensDrawG --DrawLensData)", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("（LensDrawG --DrawLensData Error#" & Err.Number & "  " & Err.Description, MsgBoxStyle.OkOnly, DEFINI.AppName)
                Err.Clear()
            End If
        Else
            If Err.Number = 6 Then
                MsgBox("レンズ描画中にオーバーフローしました。（LensDrawG --DrawLensData)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("（LensDrawG --DrawLensData）エラー #" & Err.Number & "  " & Err.Description, MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws one traced ray from the values in DataMemory: column 1 of each row maps through the y
    ''' scale, and column 3 is added to the surface's x position. The colour follows iObj (1 blue, 2
    ''' magenta, 3 dark green, 4 dark orange, 5 cyan; other values draw nothing), and iChief 1 draws
    ''' dotted, 0 solid. It adds an object-side stretch when the range starts at surface 1 and an
    ''' image-side one when it ends at Msurf - 1. ErrorEnd is 0, or 1 after an error, which makes
    ''' the callers stop.
    ''' </summary>
    Sub PlotSingleRay1(ByVal iObj As Short, ByVal iChief As Short, ByRef ErrorEnd As Object)
        Dim ys As Double
        Dim K0 As Integer
        Dim X1 As Double
        Dim Y2 As Double
        Dim Y1 As Double
        Dim y0 As Double
        Dim X2 As Double
        Dim xto0 As Double
        Dim xto As Double
        Dim CLAPtemp As Double
        Dim K2 As Integer
        Dim XPX As Double
        Dim XP As Double
        Dim YP As Double
        Dim YP1 As Double
        Dim YP2 As Double
        Dim XP3 As Double
        Dim YT As Double
        Dim XTOP As Double
        Dim YTO As Double
        Dim XTO1 As Double
        Dim CLAP0 As Double
        Dim YCOS0 As Double
        Dim XCOS0 As Double
        Dim SUMH2 As Double
        Dim xx As Single
        Dim yy1 As Single
        Dim nowt As Single
        Dim fort As Single

        If (DrawP.Image Is Nothing) Then
            DrawP.Image = New Bitmap(DrawP.ClientRectangle.Width, DrawP.ClientRectangle.Height)
        End If
        Dim gh As Graphics
        gh = Graphics.FromImage(DrawP.Image)
        Dim f1 As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim b1 As New SolidBrush(Color.Black)
        Dim siz As New SizeF(0, 0)
        On Error GoTo L999
        ErrorEnd = 0
        ' X1 and ys hold the screen y of the bottom and top of the y span, y0 and Y2 the screen x
        ' of its left and right ends, and Y1 the middle y.
        X1 = DEFINI.as_yzero
        ys = DEFINI.as_yzero - (DEFINI.as_ydmax - DEFINI.as_ydmin) * DEFINI.as_ysca
        y0 = DEFINI.as_xzero
        Y2 = DEFINI.as_xzero + (DEFINI.as_xdmax - DEFINI.as_xdmin) * DEFINI.as_xsca
        Y1 = (X1 + ys) * 0.5
        ' IERRAY(2) is compared with surface numbers while IERRAY(1) is nonzero: a value below
        ' LenStaSurf draws nothing, and the loop below stops at the segment that reaches it.
        If (ComAnalysis.IERRAY(1) <> 0 And ComAnalysis.IERRAY(2) < ComAnalysis.LenStaSurf) Then
            gh.Dispose()
            Exit Sub
        End If
        ' Object-side stretch: the ratio of columns 10 and 12 of row LenStaSurf - 1 is the slope
        ' (0 when column 12 is 0), xto0 is the ray height at surface 1 carried back by its column
        ' 3 value, and the start height adds the slope times ±LenBefore. Example: columns 10 and
        ' 12 of 0.1 and 0.995 give a slope of 0.1005, so with LenBefore 50 the start lies 5.03
        ' below xto0.
        If (ComAnalysis.LenStaSurf = 1) Then
            X2 = 0.0#
            If (DEFINI.DataMemory(ComAnalysis.LenStaSurf - 1, 12) <> 0.0#) Then
                X2 = DEFINI.DataMemory(LenStaSurf - 1, 10) / DEFINI.DataMemory(LenStaSurf - 1, 12)
            End If
            xto0 = DEFINI.DataMemory(ComAnalysis.LenStaSurf, 1) - X2 * DEFINI.DataMemory(ComAnalysis.LenStaSurf, 3)
            xto = -ComAnalysis.LenBefore
            If (DEFINI.Th(ComAnalysis.LenStaSurf - 1) < 0.0#) Then
                xto = ComAnalysis.LenBefore
            End If
            CLAPtemp = X2 * xto + xto0
            YCOS0 = DEFINI.as_yzero - (CLAPtemp - DEFINI.as_ydmin) * DEFINI.as_ysca
            XCOS0 = y0 + (ComAnalysis.Thz(K0) + xto - DEFINI.as_xdmin) * DEFINI.as_xsca
            XPX = 0.0#
            K2 = ComAnalysis.LenStaSurf
            ' CShort rounds screen coordinates to 16-bit integers; a value beyond -32768 to 32767
            ' raises overflow, error 6, which lands in L999 and sets ErrorEnd to 1.
            XP = CShort(DEFINI.as_yzero - (DEFINI.DataMemory(K2, 1) - DEFINI.as_ydmin) * DEFINI.as_ysca)
            YP = CShort(y0 + (XPX + DEFINI.DataMemory(K2, 3) - DEFINI.as_xdmin) * DEFINI.as_xsca)
            xx = CType(XCOS0, Single)
            yy1 = CType(YCOS0, Single)
            nowt = CType(YP, Single)
            fort = CType(XP, Single)
            ' The same five-colour choice, solid or dotted, is repeated for each segment below.
            If (iObj = 1) Then
                Dim p1 As New Pen(Color.Blue)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            ElseIf (iObj = 2) Then
                Dim p1 As New Pen(Color.Magenta)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            ElseIf (iObj = 3) Then
                Dim p1 As New Pen(Color.DarkGreen)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            ElseIf (iObj = 4) Then
                Dim p1 As New Pen(Color.DarkOrange)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            ElseIf (iObj = 5) Then
                Dim p1 As New Pen(Color.Cyan)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            End If
        Else
            XPX = 0.0#
            K2 = ComAnalysis.LenStaSurf
        End If
        ' A range of a single surface has no segments; L103 then sets SUMH2 for the image-side
        ' stretch.
        If (K2 >= ComAnalysis.LenEndSurf) Then
            GoTo L103
        End If
        ' One segment per surface pair, ending early at the pair whose far surface reaches
        ' IERRAY(2) while IERRAY(1) is nonzero. Each end is the surface position from CalcTTL plus
        ' column 3, at the height from column 1.
        For K0 = K2 To ComAnalysis.LenEndSurf - 1
            If (ComAnalysis.IERRAY(1) <> 0 And K0 + 1 >= ComAnalysis.IERRAY(2)) Then
                gh.Dispose()
                Exit Sub
            End If
            CalcTTL(XTOP, ComAnalysis.LenStaSurf, K0)
            XTO = y0 + (XTOP - DEFINI.as_xdmin) * DEFINI.as_xsca
            YT = Y1
            CalcTTL(XTO1, ComAnalysis.LenStaSurf, K0 + 1)
            SUMH2 = y0 + (XTO1 - DEFINI.as_xdmin) * DEFINI.as_xsca
            YP1 = DEFINI.as_yzero - (DEFINI.DataMemory(K0, 1) - DEFINI.as_ydmin) * DEFINI.as_ysca
            XTO = XTO + DEFINI.DataMemory(K0, 3) * DEFINI.as_xsca
            YP2 = CShort(DEFINI.as_yzero - (DEFINI.DataMemory(K0 + 1, 1) - DEFINI.as_ydmin) * DEFINI.as_ysca)
            XP3 = CShort(SUMH2 + DEFINI.DataMemory(K0 + 1, 3) * DEFINI.as_xsca)
            xx = CType(XTO, Single)
            yy1 = CType(YP1, Single)
            nowt = CType(XP3, Single)
            fort = CType(YP2, Single)
            If (iObj = 1) Then
                Dim p1 As New Pen(Color.Blue)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            ElseIf (iObj = 2) Then
                Dim p1 As New Pen(Color.Magenta)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            ElseIf (iObj = 3) Then
                Dim p1 As New Pen(Color.DarkGreen)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            ElseIf (iObj = 4) Then
                Dim p1 As New Pen(Color.DarkOrange)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            ElseIf (iObj = 5) Then
                Dim p1 As New Pen(Color.Cyan)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            End If
        Next
        GoTo L102
L103:
        ' With a single surface both CalcTTL calls use that surface, so SUMH2 is its x position.
        CalcTTL(XTOP, ComAnalysis.LenStaSurf, K2)
        XTO = y0 + (XPX + XTOP - DEFINI.as_xdmin) * DEFINI.as_xsca
        YT = Y1
        CalcTTL(XTO1, ComAnalysis.LenStaSurf, K2)
        SUMH2 = y0 + (XPX + XTO1 - DEFINI.as_xdmin) * DEFINI.as_xsca
L102:
        ' Image-side stretch, drawn only when the range ends at Msurf - 1 and no IERRAY(2) at or
        ' below LenEndSurf + 1 is flagged. The slope from columns 10 and 12 of the last row
        ' carries the ray LenAfter further, in the direction of Th(LenEndSurf)'s sign, to x =
        ' Thz(LenEndSurf) + CLAP0.
        If (ComAnalysis.LenEndSurf = DEFINI.Msurf - 1) Then
            If (ComAnalysis.IERRAY(1) <> 0 And ComAnalysis.IERRAY(2) <= ComAnalysis.LenEndSurf + 1) Then
                gh.Dispose()
                Exit Sub
            End If
            X2 = 0.0#
            If (DEFINI.DataMemory(ComAnalysis.LenEndSurf, 12) <> 0.0#) Then
                X2 = DEFINI.DataMemory(ComAnalysis.LenEndSurf, 10) / DEFINI.DataMemory(LenEndSurf, 12)
            End If
            xto0 = DEFINI.DataMemory(ComAnalysis.LenEndSurf, 1) - X2 * DEFINI.DataMemory(ComAnalysis.LenEndSurf, 3)
            CLAP0 = ComAnalysis.LenAfter
            If (DEFINI.Th(ComAnalysis.LenEndSurf) < 0.0#) Then
                CLAP0 = -CLAP0
            End If
            YCOS0 = X2 * CLAP0 + xto0
            YP = DEFINI.as_yzero - (DEFINI.DataMemory(ComAnalysis.LenEndSurf, 1) - DEFINI.as_ydmin) * DEFINI.as_ysca
            XP = SUMH2 + DEFINI.DataMemory(ComAnalysis.LenEndSurf, 3) * DEFINI.as_xsca
            YTO = CShort(DEFINI.as_yzero - (YCOS0 - DEFINI.as_ydmin) * DEFINI.as_ysca)
            XTOP = CShort(y0 + (ComAnalysis.Thz(ComAnalysis.LenEndSurf) + CLAP0 - DEFINI.as_xdmin) * DEFINI.as_xsca)
            xx = CType(XP, Single)
            yy1 = CType(YP, Single)
            nowt = CType(XTOP, Single)
            fort = CType(YTO, Single)
            If (iObj = 1) Then
                Dim p1 As New Pen(Color.Blue)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            ElseIf (iObj = 2) Then
                Dim p1 As New Pen(Color.Magenta)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            ElseIf (iObj = 3) Then
                Dim p1 As New Pen(Color.DarkGreen)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            ElseIf (iObj = 4) Then
                Dim p1 As New Pen(Color.DarkOrange)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            ElseIf (iObj = 5) Then
                Dim p1 As New Pen(Color.Cyan)
                p1.Width = 1
                If (iChief = 0) Then
                    p1.DashStyle = Drawing2D.DashStyle.Solid
                End If
                If (iChief = 1) Then
                    p1.DashStyle = Drawing2D.DashStyle.Dot
                End If
                gh.DrawLine(p1, xx, yy1, nowt, fort)
            End If
        End If
        gh.Dispose()
        DrawP.Invalidate()
        Exit Sub
' Any error sets ErrorEnd to 1 so DrawRays or DrawRaysAplanatic stop the run; error 6 gets an
' overflow message.
L999:
        gh.Dispose()
        ErrorEnd = 1
        If (Language = "ENG") Then
            If (Err.Number = 6) Then
                MsgBox("Over flow  (LensDrawG --PlotSingleRay1)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("（LensDrawG --PlotSingleRay1 Error#" & Err.Number & "  " & Err.Description, MsgBoxStyle.OkOnly, DEFINI.AppName)
                Err.Clear()
            End If
        Else
            If (Err.Number = 6) Then
                MsgBox("オーバーフロー(描画範囲が大き過ぎる）(PlotSingleRay1)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("エラーコード=" & Err.Number & "(PlotSingleRay1)", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets PlotSingleRayFlag to 1 and shows RayTraceDialog modally; LensDrawG_Load hides this
    ''' button and sets the flag to 2.
    ''' </summary>
    Public Sub AddSingleRay_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddSingleRay.Click
        PlotSingleRayFlag = 1
        RayTraceDialog.ShowDialog()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Users with TrialFlag 1 get a message and no copy. Otherwise the menu is hidden and the form
    ''' repainted before CaptureControl copies its client area, so the clipboard picture has no
    ''' menu. The menu then comes back and the bitmap is disposed.
    ''' </summary>
    Public Sub CopyGraph_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CopyGraph.Click
        If (TrialFlag = 1) Then
            If (Language = "ENG") Then
                MsgBox("Not available for unregistered user.", MsgBoxStyle.OkOnly, DEFINI.AppName)
            Else
                MsgBox("未登録版ではコピーできません。", MsgBoxStyle.OkOnly, DEFINI.AppName)
            End If
            Exit Sub
        End If
        Clipboard.Clear()
        MainMenu1.Visible = False
        Me.Refresh()
        Dim bmp0 As Bitmap
        bmp0 = CaptureControl(Me)
        Clipboard.SetImage(bmp0)
        MainMenu1.Visible = True
        bmp0.Dispose()
        If (Language = "ENG") Then
            MsgBox("Copied to clipboard.", MsgBoxStyle.OkOnly, DEFINI.AppName)
        Else
            MsgBox("クリップボードに図をコピーしました", MsgBoxStyle.OkOnly, DEFINI.AppName)
        End If
        Exit Sub
    End Sub


    ''' <summary>
    ''' Sets GraphReportLensFlag to 0 and LensDrawCallFlag to 1, then shows LensDrawOption without
    ''' waiting for it.
    ''' </summary>
    Public Sub DrawOption_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DrawOption.Click
        GraphReportLensFlag = 0
        LensDrawCallFlag = 1
        LensDrawOption.Show()
    End Sub

    ''' <summary>
    ''' Sets help, title and texts, checks the stop position, places and sizes the form from the
    ''' values LensDrawG_FormClosed saved, clears DataMemory, and runs the redraw chain. Pan and
    ''' zoom are not reset here. An invalid stop returns before placement and drawing.
    ''' </summary>
    Private Sub LensDrawG_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim MS1 As String
        Dim k As Integer
        Dim k0 As Integer

        Dim fi1 As New IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        ' The help file is hlp\MIVIRO.chm in the executable's folder, opened at topic id 12007.
        HelpProvider1.HelpNamespace = fi1.Directory.FullName & "\hlp\MIVIRO.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TopicId)
        HelpProvider1.SetHelpKeyword(Me, "12007")

        If (Language = "ENG") Then
            Me.Text = "Lens Drawing"
        Else
            Me.Text = "光路図"
        End If

        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        On Error GoTo L999

        ' Position is restored relative to the main form MIVIRO, using the offsets saved in
        ' FormClosed. An edge at 0 or beyond is set to 30.
        Me.Top = My.Forms.MIVIRO.Top + ComAnalysis.OutLY
        Me.Left = My.Forms.MIVIRO.Left + ComAnalysis.OutLX
        If Me.Top <= 0 Then Me.Top = 30
        If Me.Left <= 0 Then Me.Left = 30
        ' Width and height come from LdrawWidthIni and LdrawHeightIni, stored at the previous
        ' close.
        Me.Width = ComAnalysis.LdrawWidthIni
        Me.Height = ComAnalysis.LdrawHeightIni
        ' A form whose top or left starts at 80% of the primary screen or beyond is pulled back so
        ' its far edge meets the screen edge. Example: screen height 1080 and top 900 (at least
        ' 864) with a form height of 600 give a top of 480.
        If (Me.Top >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.8) Then
            Me.Top = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height
        End If
        If (Me.Left >= System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.8) Then
            Me.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - Me.Width
        End If
        If (Language = "ENG") Then
            Me.Text = "Lens Drawing"
            Me.MnuClose.Text = "Close"
            Me.DrawOption.Text = "DrawOption"
            Me.CopyGraph.Text = "Copy"
            Me.HelpMenu.Text = "Help"
            Me.ZoomIn.ToolTipText = "Zoom In"
            Me.ZoomOut.ToolTipText = "Zoom Out"
            Me.ToLeft.ToolTipText = "Move to left"
            Me.ToRight.ToolTipText = "Move to right"
            Me.ToUp.ToolTipText = "Move up"
            Me.ToDown.ToolTipText = "Move down"
            Me.ToOrig.ToolTipText = "Default"
        Else
            Me.Text = "光路図"
            Me.MnuClose.Text = "閉じる"
            Me.DrawOption.Text = "描画条件"
            Me.CopyGraph.Text = "コピー"
            Me.HelpMenu.Text = "ヘルプ"
            Me.ZoomIn.ToolTipText = "拡大"
            Me.ZoomOut.ToolTipText = "縮小"
            Me.ToLeft.ToolTipText = "左へ移動"
            Me.ToRight.ToolTipText = "右へ移動"
            Me.ToUp.ToolTipText = "上へ移動"
            Me.ToDown.ToolTipText = "下へ移動"
            Me.ToOrig.ToolTipText = "原表示に戻る"
        End If

        DrawP.Top = 62
        DrawP.Left = 0
        DrawP.Width = Me.ClientRectangle.Width
        DrawP.Height = Me.ClientRectangle.Height - 93
        ' The form is shown before drawing, and LensDrawnFlag stays 1 until LensDrawG_FormClosed
        ' clears it.
        Me.Visible = True
        ComAnalysis.LensDrawnFlag = 1
        AddSingleRay.Visible = False
        ' DataMemory rows 0 to Msurf are zeroed, so the first plots start from cleared values.
        For k = 0 To DEFINI.Msurf
            For k0 = 0 To 12
                DEFINI.DataMemory(k, k0) = 0.0#
            Next
        Next
        ComAnalysis.PlotSingleRayFlag = 2
        ' When Th(0) + Th(1) is within 1e-5 of 0 and Rn(1, 1) within 1e-5 of 1, drawing starts at
        ' surface 2 instead of 1; the change stays in the shared LenStaSurf.
        If ((Math.Abs(DEFINI.Th(0) + DEFINI.Th(1)) < 0.00001 And LenStaSurf = 1) _
                    And (Math.Abs(DEFINI.Rn(1, 1) - 1) < 0.00001)) Then
            LenStaSurf = 2 '物面＝第一面（厚みがない平板）のとき
        End If

        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
        ' LenScaSave records LenSca only when the whole range is shown, from surface 2 in the case
        ' above or else from surface 1, through Msurf - 1.
        If ((Math.Abs(DEFINI.Th(0) + DEFINI.Th(1)) < 0.00001 And Math.Abs(DEFINI.Rn(1, 1) - 1) < 0.00001)) Then
            If (LenStaSurf = 2 And LenEndSurf = DEFINI.Msurf - 1) Then
                ComAnalysis.LenScaSave = ComAnalysis.LenSca
            End If
        Else
            If (LenStaSurf = 1 And LenEndSurf = DEFINI.Msurf - 1) Then
                ComAnalysis.LenScaSave = ComAnalysis.LenSca
            End If
        End If
        Exit Sub
L999:
        If (Language = "ENG") Then
            MsgBox("Unexpected Error.--lensdrawg_load" & Err.Number, MsgBoxStyle.OkOnly, DEFINI.AppName)
        Else
            MsgBox("予期しないエラーが発生しました--lensdrawg_load" & Err.Number, MsgBoxStyle.OkOnly, DEFINI.AppName)
        End If
    End Sub

    ''' <summary>
    ''' Redraws for the new size without the stop check and without resetting pan or zoom; DrawBase
    ''' refits DrawP to the client area.
    ''' </summary>
    Private Sub LensDrawG_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Saves the offset from the main form MIVIRO and the size for the next LensDrawG_Load, and
    ''' clears LensDrawnFlag. Example: a top of 250 with MIVIRO at 100 stores 150, so a later load
    ''' with MIVIRO at 300 places the form at 450.
    ''' </summary>
    Private Sub LensDrawG_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ComAnalysis.OutLY = Me.Top - My.Forms.MIVIRO.Top
        ComAnalysis.OutLX = Me.Left - My.Forms.MIVIRO.Left
        ComAnalysis.LdrawWidthIni = Me.Width
        ComAnalysis.LdrawHeightIni = Me.Height
        ComAnalysis.LensDrawnFlag = 0
    End Sub

    ''' <summary>
    ''' Redraws once with DrawScaleFactor times (1 + DrawZoomFactor), then puts the factor back; the
    ''' zoom lasts because DrawBase divides LenSca by the factor. Example: DrawZoomFactor 0.2 and
    ''' LenSca 10 leave LenSca at 8.333.
    ''' </summary>
    Public Sub MnuZoomIn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuZoomIn.Click
        Dim StoreScaleFactor As Double
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        StoreScaleFactor = DrawScaleFactor
        DrawScaleFactor = DrawScaleFactor * (1.0# + DrawZoomFactor)
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
        DrawScaleFactor = StoreScaleFactor
    End Sub

    ''' <summary>
    ''' Works like zooming in, using (1 - DrawZoomFactor). Example: 0.2 turns LenSca 10 into 12.5,
    ''' so the drawing shrinks to 0.8 times its size.
    ''' </summary>
    Public Sub MnuZoomOut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuZoomOut.Click
        Dim StoreScaleFactor As Double
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        StoreScaleFactor = DrawScaleFactor
        DrawScaleFactor = DrawScaleFactor * (1.0# - DrawZoomFactor)
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
        DrawScaleFactor = StoreScaleFactor
    End Sub

    ''' <summary>
    ''' Full reset: pan offsets 0, DrawScaleFactor 1 and LenSca back to LenScaOrigin, then a redraw.
    ''' ToOrig and a double click on DrawP run the same steps.
    ''' </summary>
    Public Sub MnuZoomOutDefault_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuZoomOutDefault.Click
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        as_xzero_move = 0.0#
        as_yzero_move = 0.0#
        DrawScaleFactor = 1.0#
        ComAnalysis.LenSca = ComAnalysis.LenScaOrigin
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the drawing down by DrawMoveFactor of DrawP's height, since screen y grows downward;
    ''' as_yzero_move carries the offset into DrawBase. Example: a height of 400 and DrawMoveFactor
    ''' 0.1 shift it 40 pixels.
    ''' </summary>
    Public Sub MoveDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveDown.Click
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        as_yzero_move = as_yzero_move + DrawP.Height * DrawMoveFactor
        ' With DrawScaleFactor at 1, DrawBase leaves LenSca unchanged, so panning keeps the zoom
        ' level.
        DrawScaleFactor = 1.0#
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the drawing left by DrawMoveFactor of DrawP's width through as_xzero_move.
    ''' </summary>
    Public Sub MoveLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveLeft.Click
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        as_xzero_move = as_xzero_move - DrawP.Width * DrawMoveFactor
        DrawScaleFactor = 1.0#
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the drawing right by the same step as MoveLeft.
    ''' </summary>
    Public Sub MoveRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveRight.Click
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        as_xzero_move = as_xzero_move + DrawP.Width * DrawMoveFactor
        DrawScaleFactor = 1.0#
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the drawing up by DrawMoveFactor of DrawP's height.
    ''' </summary>
    Public Sub MoveUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveUp.Click
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        as_yzero_move = as_yzero_move - DrawP.Height * DrawMoveFactor
        DrawScaleFactor = 1.0#
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets only the pan offsets and DrawScaleFactor. LenSca is kept, so unlike MnuZoomOutDefault
    ''' the zoom level survives.
    ''' </summary>
    Public Sub MoveOrigin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MoveOrigin.Click
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        as_xzero_move = 0.0#
        as_yzero_move = 0.0#
        DrawScaleFactor = 1.0#
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
    End Sub

    Private Sub MnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Makes two KeybdEvent calls for key code &amp;H70 that differ only in their third argument.
    ''' </summary>
    Private Sub HelpMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpMenu.Click
        KeybdEvent(&H70, &H0, &H0, &H0)
        KeybdEvent(&H70, &H0, &H2, &H0)
    End Sub

    ''' <summary>
    ''' Double-clicking the drawing runs the same full reset as MnuZoomOutDefault, LenSca included.
    ''' </summary>
    Private Sub DrawP_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawP.DoubleClick
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        as_xzero_move = 0.0#
        as_yzero_move = 0.0#
        DrawScaleFactor = 1.0#
        ComAnalysis.LenSca = ComAnalysis.LenScaOrigin
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toolbar copy of MnuZoomIn_Click.
    ''' </summary>
    Private Sub ZoomIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomIn.Click
        Dim StoreScaleFactor As Double
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        StoreScaleFactor = DrawScaleFactor
        DrawScaleFactor = DrawScaleFactor * (1.0# + DrawZoomFactor)
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
        DrawScaleFactor = StoreScaleFactor
    End Sub

    ''' <summary>
    ''' Toolbar copy of MnuZoomOut_Click.
    ''' </summary>
    Private Sub ZoomOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomOut.Click
        Dim StoreScaleFactor As Double
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        StoreScaleFactor = DrawScaleFactor
        DrawScaleFactor = DrawScaleFactor * (1.0# - DrawZoomFactor)
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
        DrawScaleFactor = StoreScaleFactor
    End Sub

    ''' <summary>
    ''' Toolbar copy of the full reset, LenSca included.
    ''' </summary>
    Private Sub ToOrig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToOrig.Click
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        as_xzero_move = 0.0#
        as_yzero_move = 0.0#
        DrawScaleFactor = 1.0#
        ComAnalysis.LenSca = ComAnalysis.LenScaOrigin
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Toolbar copy of MoveLeft_Click.
    ''' </summary>
    Private Sub ToLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToLeft.Click
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        as_xzero_move = as_xzero_move - DrawP.Width * DrawMoveFactor
        DrawScaleFactor = 1.0#
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toolbar copy of MoveRight_Click.
    ''' </summary>
    Private Sub ToRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToRight.Click
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        as_xzero_move = as_xzero_move + DrawP.Width * DrawMoveFactor
        DrawScaleFactor = 1.0#
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toolbar copy of MoveUp_Click.
    ''' </summary>
    Private Sub ToUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToUp.Click
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        as_yzero_move = as_yzero_move - DrawP.Height * DrawMoveFactor
        DrawScaleFactor = 1.0#
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toolbar copy of MoveDown_Click.
    ''' </summary>
    Private Sub ToDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToDown.Click
        Dim MS1 As String
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (Language = "ENG") Then
                MS1 = "Invalid STOP position."
                MS1 = MS1 & Chr(13) & Chr(10) & "'Entrance pupil' and 'Object surface' have same position."
            Else
                MS1 = "絞り面の指定が不適切です"
                MS1 = MS1 & Chr(13) & Chr(10) & "入射瞳が物体面に重なります"
            End If
            MsgBox(MS1, MsgBoxStyle.OkOnly, DEFINI.AppName)
            ComAnalysis.SCY1 = 0.0#
            Exit Sub
        End If
        as_yzero_move = as_yzero_move + DrawP.Height * DrawMoveFactor
        DrawScaleFactor = 1.0#
        Call DrawBase()
        Call DrawBaseQ()
        Call DrawLensData()
        If (LenRayPlot = 1) Then
            If (RayAiming = 1) Then
                Call DrawRays()
            Else
                If (AplanaticAiming = 0) Then
                    Call DrawRays()
                Else
                    Call DrawRaysAplanatic()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set by the first activation that finds the stop invalid and cleared by the first that finds
    ''' it valid; LensDrawG_Activated is the only code that reads or writes it.
    ''' </summary>
    Private StopMsgShown As Boolean

    ''' <summary>
    ''' Every activation runs a full view reset and redraw through LensDefalt, except that an
    ''' invalid stop position is reported only once until it becomes valid again.
    ''' </summary>
    Private Sub LensDrawG_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If (Math.Abs(DEFINI.Th(0) + EntPupil) <= 0.000001) Then
            If (StopMsgShown) Then
                Exit Sub
            End If
            ' Set before LensDefalt shows its message, so an activation that arrives when that
            ' message box closes returns early.
            StopMsgShown = True
        Else
            StopMsgShown = False
        End If
        Call LensDefalt()
    End Sub

End Class
