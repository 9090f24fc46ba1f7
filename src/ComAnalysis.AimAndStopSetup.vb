' Sets up the stop, pupil and aiming values of the optical system and manages the rows of input
' controls on LensDrawCondition. SysMagSetIni is the entry point. It takes system values from one
' Nodp trace, then calls AstopSetIni, ApertSetIni and FieldSetIni in that order. AstopSetIni sets
' EntPupil, SAY0, SCY1 and ExtPupil from ASTOP, Msurf, Th, Rn, SAY1 and SCY0. AplanaticRef traces
' three rays through TSKEWstart and reads their cosines back from Ray. All of these methods share
' module-level globals rather than passing values.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ComAnalysis


    ''' <summary>
    ''' Returns 1 as soon as any surface from istart to iend has a negative Rn(i, 1), and 0
    ''' otherwise. If istart &gt; iend the loop does not run and the result is 0. For example, Rn(3,
    ''' 1) = -1 with a range of 1 to 5 gives 1. Both bounds go through CShort, so values outside the
    ''' Short range throw.
    ''' </summary>
    Function CheckReflect(ByRef istart, ByRef iend) '2005/7/21
        Dim i As Short
        Dim ref_flg
        Dim k As Short
        k = CShort(istart)
        Dim j As Short
        j = CShort(iend)
        ref_flg = 0
        For i = k To j
            If Rn(i, 1) < 0 Then
                ref_flg = 1
                Exit For
            End If
        Next i
        CheckReflect = ref_flg
    End Function

    ''' <summary>
    ''' The bitmap is sized to the client area only on the first call and is reused afterwards, so a
    ''' later resize of the box does not resize it. A zero-width or zero-height client area makes
    ''' New Bitmap throw ArgumentException. The caller owns the returned Graphics and should dispose
    ''' it.
    ''' </summary>
    Function AutoGraphics(ByVal picSource As System.Windows.Forms.PictureBox) As System.Drawing.Graphics

        If picSource.Image Is Nothing Then
            ' Assign a bitmap the first time you call this 
            ' function for this picture box.
            picSource.Image = New Bitmap( _
                picSource.ClientRectangle.Width, _
                picSource.ClientRectangle.Height)
        End If

        ' Return a Graphics object for the picture box's Image.
        Return Graphics.FromImage(picSource.Image)
    End Function


    '20040514 the sub updated based on the text book page31----------

    Public Sub AplanaticRef(ByRef yobj, ByRef xobj, ByRef zobj, ByRef YcosUp, ByRef YcosLo, ByRef XcosUp, ByRef XcosLo, ByRef YcosCen, ByRef XcosCen, ByRef Ycos0X)  '2005/7/21

        ' Leaves every ByRef output untouched when aplanatic aiming is off or ObjNA is at most
        ' 0.1, so callers keep whatever values they passed in.
        If AplanaticAiming = 0 Or ObjNA <= 0.1 Then Exit Sub
        Dim ij, aray0 As Short
        Dim xray1, xray0 As Double
        '20070525 reversed start 209
        If IncidentTelecen = 1 And ASTOP = 0 Then
            ' Aim point of the upper ray. With telecentric incidence and no stop it is offset from
            ' yobj by SAY1. With a stop and fixed aiming it is offset by SAY0. With RayAiming = 1
            ' it uses the pupil's upper half-height PlaneYeUp - PlaneYeCt.
            xray1 = yobj + 1 * SAY1
            xray0 = xobj + 0 * SAY1
        ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
            xray1 = 1 * SAY0
            xray0 = 0 * SAY0
        ElseIf ASTOP = 0 Then
            xray1 = 1 * SAY1
            xray0 = 0 * SAY1
        Else
            If RayAiming = 0 Then '20080515
                xray1 = 1 * SAY0
                xray0 = 0 * SAY0
            ElseIf RayAiming = 1 Then
                xray1 = 1 * (PlaneYeUp - PlaneYeCt)
                xray0 = 0 * PlaneXeUp
            End If
        End If
        ij = 1
        aray0 = 1S
        ' Each TSKEWstart call overwrites row 0 of Ray, so its result must be copied out before
        ' the next trace.
        Call TSKEWstart(ij, yobj, xobj, zobj, xray1, xray0, aray0) '20071017 yobj-->yobj
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        YcosUp = Ray(0, 10) '----------200407----------------------ray1
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If IncidentTelecen = 1 And ASTOP = 0 Then
            ' Mirror of the upper ray with the sign flipped. For RayAiming = 1 it uses the lower
            ' half-height PlaneYeCt - PlaneYeLo, so a pupil that is not centred gives different
            ' upper and lower offsets.
            xray1 = yobj - 1 * SAY1
            xray0 = xobj + 0 * SAY1
        ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
            xray1 = -1 * SAY0
            xray0 = 0 * SAY0
        ElseIf ASTOP = 0 Then
            xray1 = -1 * SAY1
            xray0 = 0 * SAY1
        Else
            If RayAiming = 0 Then
                xray1 = -1 * SAY0
                xray0 = 0 * SAY0
            ElseIf RayAiming = 1 Then
                xray1 = -1 * (PlaneYeCt - PlaneYeLo)
                xray0 = 0 * PlaneXeUp
            End If
        End If
        '20040818
        ij = 1
        aray0 = 1S
        Call TSKEWstart(ij, yobj, xobj, zobj, xray1, xray0, aray0) '20071017 yobj-->yobj
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        YcosLo = Ray(0, 10)
        ' Midpoint of the two marginal cosines. For example, 0.1 and -0.08 give 0.01.
        YcosCen = (YcosUp + YcosLo) * 0.5
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Dim LenEpyObjyWork As Double
        ' Distance from the object point to the axial entrance-pupil point, signed like Th(0) +
        ' EntPupil. For example, Th(0) + EntPupil = 30 and yobj = 40 give 50 and a ratio of 0.8,
        ' while -30 gives -50 and -0.8.
        LenEpyObjyWork = Math.Sqrt((Th(0) + EntPupil) ^ 2 + yobj ^ 2)
        If (Th(0) + EntPupil) < 0 Then LenEpyObjyWork = -LenEpyObjyWork
        Ycos0X = 0.0
        ' The guard keeps Ycos0X at 0 instead of dividing by zero when the object sits on the
        ' pupil with yobj = 0.
        If LenEpyObjyWork <> 0 Then Ycos0X = yobj / LenEpyObjyWork
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        If IncidentTelecen = 1 And ASTOP = 0 Then
            ' Third ray, offset in x instead of y. For RayAiming = 1 it is aimed at the pupil
            ' centre height PlaneYeCt and at PlaneXeRm.
            xray1 = yobj + 0 * SAY1
            xray0 = xobj + 1 * SAY1
        ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
            xray1 = 0 * SAY0
            xray0 = 1 * SAY0
        ElseIf ASTOP = 0 Then
            xray1 = 0 * SAY1
            xray0 = 1 * SAY1
        Else
            If RayAiming = 0 Then
                xray1 = 0 * SAY0
                xray0 = 1 * SAY0
            ElseIf RayAiming = 1 Then
                xray1 = PlaneYeCt
                xray0 = 1 * PlaneXeRm
            End If
        End If
        '2004081
        ij = 1
        aray0 = 1S
        Call TSKEWstart(ij, yobj, xobj, zobj, xray1, xray0, aray0) '20071017 yobj-->yobj
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        Ycos0X = Ray(0, 10)                 '---------20040722----------ray1
        XcosUp = Ray(0, 11)                 '---------20040722----------ray1
        ' The lower x cosine is taken as the mirror of the upper one, so XcosCen always comes out
        ' as 0 for a finite XcosUp.
        XcosLo = -XcosUp
        XcosCen = (XcosUp + XcosLo) * 0.5
        '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
        'NOTE: for DrawObjNbrV >=2, MUST be added expansion form, checking the DrawObjNbrV value, before loading the new form, must be unloaded the 
        '      previous loaded forms.

    End Sub

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Public Sub DrawRaysCondOpen(ByRef NewObjNbrV)
        '2002.12.24
        Dim num As Short
        ' Index 1 of each control array is not loaded here, so it must already exist. Rows start
        ' at 2 and sit 30 units apart, for example 180 for row 2 and 210 for row 3. Columns are at
        ' 10, 150, 290, 430 and 600. Call this only when no higher index is loaded yet.
        For num = 2 To NewObjNbrV
            LensDrawCondition.DrawObjY.Load(num)
            LensDrawCondition.DrawObjY(num).Visible = 1
            LensDrawCondition.DrawObjY(num).Top = 150 + (num - 1) * 30
            LensDrawCondition.DrawObjY(num).Left = 10

            LensDrawCondition.DrawObjX.Load(num)
            LensDrawCondition.DrawObjX(num).Visible = 1
            LensDrawCondition.DrawObjX(num).Top = 150 + (num - 1) * 30
            LensDrawCondition.DrawObjX(num).Left = 150

            LensDrawCondition.DrawRefL.Load(num)
            LensDrawCondition.DrawRefL(num).Visible = 1
            LensDrawCondition.DrawRefL(num).Top = 150 + (num - 1) * 30
            LensDrawCondition.DrawRefL(num).Left = 290

            LensDrawCondition.DrawRefU.Load(num)
            LensDrawCondition.DrawRefU(num).Visible = 1
            LensDrawCondition.DrawRefU(num).Top = 150 + (num - 1) * 30
            LensDrawCondition.DrawRefU(num).Left = 430

            LensDrawCondition.DrawRaysNbr.Load(num)
            LensDrawCondition.DrawRaysNbr(num).Visible = 1
            LensDrawCondition.DrawRaysNbr(num).Top = 150 + (num - 1) * 30
            LensDrawCondition.DrawRaysNbr(num).Left = 600
        Next num
        Dim num2 As Double
        Dim num4 As Short
        ' Fills DrawObjNbrV rows, not NewObjNbrV rows, so DrawObjNbrV must not exceed the number
        ' of rows loaded. RSet pads each value on the left, or keeps only its leftmost characters,
        ' to 16 characters for numbers and 5 for ray counts.
        For num = 1 To DrawObjNbrV
            num2 = DrawObjYV(num)
            LensDrawCondition.DrawObjY(num).Text = VB.RSet(LenDot6format(num2), 16)
            num2 = DrawObjXV(num)
            LensDrawCondition.DrawObjX(num).Text = VB.RSet(LenDot6format(num2), 16)
            num2 = DrawRefVL(num)
            LensDrawCondition.DrawRefL(num).Text = VB.RSet(LenDot6format(num2), 16)
            num2 = DrawRefVU(num)
            LensDrawCondition.DrawRefU(num).Text = VB.RSet(LenDot6format(num2), 16)
            num4 = DrawRaysNbrV(num)
            LensDrawCondition.DrawRaysNbr(num).Text = VB.RSet(num4.ToString("0"), 5)
        Next num
    End Sub
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Public Sub DrawRaysCondUpdate(ByRef NewObjNbrV)
        Dim num As Short, n1 As Short, n2 As Short
        Dim n3 As Double
        Dim n4 As Short
        Dim n6 As Short

        ' When growing or keeping the count, rows with an index up to the current DrawObjNbrV
        ' already exist, so only the higher indexes are loaded. Every row from 2 upward is
        ' repositioned.
        If NewObjNbrV >= DrawObjNbrV Then
            ' only future forms are loaded 
            n6 = NewObjNbrV
            For num = 2 To n6
                If num > DrawObjNbrV Then LensDrawCondition.DrawObjY.Load(num) '20050303
                LensDrawCondition.DrawObjY(num).Visible = 1
                LensDrawCondition.DrawObjY(num).Top = 150 + (num - 1) * 30
                LensDrawCondition.DrawObjY(num).Left = 10

                If num > DrawObjNbrV Then LensDrawCondition.DrawObjX.Load(num) '20050303
                LensDrawCondition.DrawObjX(num).Visible = 1
                LensDrawCondition.DrawObjX(num).Top = 150 + (num - 1) * 30
                LensDrawCondition.DrawObjX(num).Left = 150

                If num > DrawObjNbrV Then LensDrawCondition.DrawRefL.Load(num) '20050303
                LensDrawCondition.DrawRefL(num).Visible = 1
                LensDrawCondition.DrawRefL(num).Top = 150 + (num - 1) * 30
                LensDrawCondition.DrawRefL(num).Left = 290
                If num > DrawObjNbrV Then LensDrawCondition.DrawRefU.Load(num) '20050303
                LensDrawCondition.DrawRefU(num).Visible = 1
                LensDrawCondition.DrawRefU(num).Top = 150 + (num - 1) * 30
                LensDrawCondition.DrawRefU(num).Left = 430
                If num > DrawObjNbrV Then LensDrawCondition.DrawRaysNbr.Load(num) '20050303  
                LensDrawCondition.DrawRaysNbr(num).Visible = 1
                LensDrawCondition.DrawRaysNbr(num).Top = 150 + (num - 1) * 30
                LensDrawCondition.DrawRaysNbr(num).Left = 600
            Next num
            ' all objects are actually used

            For num = 1 To DrawObjNbrV
                ' Text is written only for rows up to the current DrawObjNbrV. Rows loaded above
                ' it keep their default text until this is run again with the larger count.
                n3 = DrawObjYV(num)
                LensDrawCondition.DrawObjY(num).Text = VB.RSet(LenDot6format(n3), 16)
                n3 = DrawObjXV(num)
                LensDrawCondition.DrawObjX(num).Text = VB.RSet(LenDot6format(n3), 16)
                n3 = DrawRefVL(num)
                LensDrawCondition.DrawRefL(num).Text = VB.RSet(LenDot6format(n3), 16)
                n3 = DrawRefVU(num)
                LensDrawCondition.DrawRefU(num).Text = VB.RSet(LenDot6format(n3), 16)
                n4 = DrawRaysNbrV(num)
                LensDrawCondition.DrawRaysNbr(num).Text = VB.RSet(n4.ToString("0"), 5)
            Next num
        End If
        If NewObjNbrV < DrawObjNbrV Then
            n1 = NewObjNbrV + 1
            n2 = DrawObjNbrV
            ' Unloads from the highest index down to NewObjNbrV + 1. For example, a count of 5
            ' reduced to 3 unloads 5 and then 4. DrawObjNbrV itself is not changed here.
            For num = n2 To n1 Step -1
                LensDrawCondition.DrawObjY.Unload(num)
                LensDrawCondition.DrawObjX.Unload(num)
                LensDrawCondition.DrawRefL.Unload(num)
                LensDrawCondition.DrawRefU.Unload(num)
                LensDrawCondition.DrawRaysNbr.Unload(num)

            Next num
        End If
    End Sub
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

    Public Sub AstopSetIni()
        '20040802
        Dim msgg As String
        Dim Ir As Short
        Dim iter As Short
        iter = 0
        ' Any stop number outside 1 to Msurf - 1 falls back to surface 1. In that case the
        ' entrance pupil is placed on the front surface and only the exit pupil is computed at
        ' label 70.
        If ASTOP <= 0 Or ASTOP >= Msurf Then ASTOP = 1
        If ASTOP = 1 Then
            ' No astop defined;  Pupil at the front surface.
            EntPupil = 0
            GoTo 70
        End If
        Dim iforty1 As Short
        Dim aray1forty1 As Short
        Dim aray2forty1 As Short
        Dim zzforty1 As Double
        Dim PlaneXeUpforty1 As Double
        Dim RotationAngleAboutZaxis As Double
        Dim RotationAngleAboutYaxis As Double
        Dim RotationAngleAboutXaxis As Double
        Dim ShiftAlongXaxis As Double
        Dim ShiftAlongYaxis As Double
        Dim ShiftAlongZaxis As Double
        Dim PlaneYeUpforty1 As Double
        Dim PlaneXeRmforty1 As Double
        Dim PlaneYeCtforty1 As Double
        Dim SAYwork As Double
        Dim SCYwork As Double
        If ASTOP < Msurf Then
            iforty1 = 1
            aray2forty1 = ASTOP
            If iforty1 < aray2forty1 Then
            Else
                If Language = "ENG" Then
                    ' This error path leaves through label 200, so EntPupil, SAY0, SCY1 and
                    ' ExtPupil keep their earlier values.
                    MsgBox("Invalid STOP surface number.", MsgBoxStyle.OkOnly, AppName)
                Else
                    Call MsgBox("レンズデータまたは絞り面番号が不適切です", MsgBoxStyle.OkOnly, AppName)
                End If
                iter = 1
                GoTo 200
            End If
            ' The trace to the stop passes -2 here, while the exit-pupil trace at label 70 passes
            ' 1.
            aray1forty1 = -2

            ' When Rn(ASTOP - 1, 1) equals 1, the trace ends at surface ASTOP - 1 with that
            ' surface's thickness. Otherwise it ends at the stop with a tiny nonzero distance
            ' rather than exactly 0.
            If (Rn(ASTOP - 1, 1) = 1) Then
                zzforty1 = Th(ASTOP - 1)
                Call Nodp(iforty1, ASTOP - 1, aray1forty1, zzforty1, PlaneXeUpforty1, RotationAngleAboutZaxis, RotationAngleAboutYaxis, RotationAngleAboutXaxis, ShiftAlongXaxis, ShiftAlongYaxis, ShiftAlongZaxis, PlaneYeUpforty1, PlaneXeRmforty1, PlaneYeCtforty1, iter)
            Else
                zzforty1 = 0.000000000000001
                Call Nodp(iforty1, aray2forty1, aray1forty1, zzforty1, PlaneXeUpforty1, RotationAngleAboutZaxis, RotationAngleAboutYaxis, RotationAngleAboutXaxis, ShiftAlongXaxis, ShiftAlongYaxis, ShiftAlongZaxis, PlaneYeUpforty1, PlaneXeRmforty1, PlaneYeCtforty1, iter)
            End If

            ' If Nodp reports a nonzero iter, EntPupil falls back to the sum of thicknesses 1 to
            ' ASTOP - 1. For example, ASTOP = 4 with thicknesses 2, 5 and 3 gives 10.
            If iter <> 0 Then
                EntPupil = 0
                For Ir = 1 To aray2forty1 - 1
                    EntPupil = EntPupil + Th(Ir)
                Next Ir
            Else
                EntPupil = -PlaneXeUpforty1
            End If

            ' Scales SAY1 from the object distance Th(0) to the object-to-pupil distance and keeps
            ' the magnitude. For example, SAY1 = 5, Th(0) = 100 and EntPupil = 20 give SAY0 = 6. A
            ' Th(0) of 0 makes SAYwork infinite or NaN.
            SAYwork = SAY1 / Th(0)
            SAY0 = (Th(0) + EntPupil) * SAYwork
            If SAY0 < 0 Then
                SAY0 = -SAY0
            End If

            ' SCY1 = EntPupil * SCY0 / (Th(0) + EntPupil). For example, SCY0 = 0.1, Th(0) = 100
            ' and EntPupil = 20 give about 0.01667. Distances under 1e-6 are refused, which avoids
            ' dividing by almost zero.
            If Math.Abs(Th(0) + EntPupil) >= 0.000001 Then
                SCYwork = SCY0 / (Th(0) + EntPupil)
                SCY1 = EntPupil * SCYwork
            Else
                If Language = "ENG" Then
                    msgg = "Invalid STOP position."
                    msgg = msgg & Chr(13) & Chr(10) + "Object surface and Entrance Pupil have the same position."
                Else
                    msgg = "絞り面の指定が不適切です"
                    msgg = msgg & Chr(13) & Chr(10) + "入射瞳が物体面に重なります"
                End If
                MsgBox(msgg, MsgBoxStyle.OkOnly, AppName)
                SCY1 = 0
                ' Skips the exit-pupil trace, so ExtPupil keeps its earlier value.
                GoTo 200
            End If
        End If
70:
        aray1forty1 = 1
        zzforty1 = 0.000000000000001
        If (EntPupil <> 0) Then
            ' The trace over surfaces 1 to Msurf - 1 starts at -EntPupil, or at a tiny nonzero
            ' value when EntPupil is 0. The iter returned by this trace is not checked before
            ' ExtPupil is set.
            zzforty1 = -EntPupil
        End If
        Call Nodp(1, Msurf - 1, aray1forty1, zzforty1, PlaneXeUpforty1, RotationAngleAboutZaxis, RotationAngleAboutYaxis, RotationAngleAboutXaxis, ShiftAlongXaxis, ShiftAlongYaxis, ShiftAlongZaxis, PlaneYeUpforty1, PlaneXeRmforty1, PlaneYeCtforty1, iter)


        ExtPupil = PlaneXeUpforty1

200:
    End Sub

    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Public Sub SysMagSetIni()
        '20040810
        Dim PlaneCurrentIz As Double ' former SCY
        Dim PlaneCurrentIy As Double
        Dim PlaneCurrentIx As Double
        Dim PlaneCurrentExitPupilz As Double
        Dim PlaneCurrentExitPupily As Double
        Dim PlaneCurrentExitPupilx As Double
        Dim PlaneCurrentEntrancePupilz As Double
        Dim PlaneCurrentEntrancePupily As Double
        Dim PlaneCurrentEntrancePupilx As Double
        Dim PlaneCurrentObjectz As Double
        Dim PlaneCurrentObjecty As Double
        Dim PlaneCurrentObjectx As Double
        Dim CurrentRefractiveIndexAfterSurface As Double
        Dim Refl As Short
        Dim PlaneNextObjectz As Double
        Dim PlaneNextObjecty As Double
        Dim PlaneNextObjectx As Double
        Dim i As Short
        Dim j As Short
        Dim aray2 As Short
        Dim aray1 As Double
        Dim iter As Short

        ' Argument order is that of the Nodp calls in AstopSetIni, and the local names do not
        ' match their slots; go by position. SysMag receives the slot AstopSetIni calls PlaneXeRm
        ' and SysBack the PlaneYeUp slot. SysFnp receives the sixth argument and SysSnp the
        ' seventh. Refl takes the iter slot.
        Call Nodp(1, Msurf - 1, 1, Th(0), PlaneCurrentObjectz, PlaneCurrentEntrancePupily, PlaneCurrentExitPupily, PlaneCurrentObjectx, PlaneNextObjectz, PlaneCurrentEntrancePupilz, PlaneNextObjectx, PlaneNextObjecty, PlaneCurrentObjecty, PlaneCurrentExitPupilz, Refl)
        SysObj = Th(0)
        SysMag = PlaneCurrentObjecty
        SysBack = PlaneNextObjecty
        PlaneCurrentIz = PlaneCurrentEntrancePupilz
        SysFnp = PlaneCurrentEntrancePupily
        SysSnp = PlaneCurrentExitPupily
        ' The stop and pupil setup runs only after SysObj, SysMag, SysBack, SysFnp and SysSnp are
        ' assigned. Aperture and field setup run after it.
        Call AstopSetIni()
        Call ApertSetIni()
        Call FieldSetIni()
    End Sub
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    Public Sub PMAT(ByRef A, ByRef B)            'AO.2002.5.20
        Dim i As Short
        Dim j As Short
        Dim C(2, 2) As Double
        For i = 1 To 2
            For j = 1 To 2
                C(i, j) = A(i, 1) * B(1, j) + A(i, 2) * B(2, j)
            Next j
        Next i
        B(1, 1) = C(1, 1)
        B(1, 2) = C(1, 2)
        B(2, 1) = C(2, 1)
        B(2, 2) = C(2, 2)
    End Sub

    '&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Public Sub SetWindowTop(ByRef hWnd As Integer)
        ' In Win32 SetWindowPos, -1 is the topmost insert-after value and flag 3 combines no-size
        ' and no-move. The four zero position and size arguments are therefore ignored.
        SetWindowPos(hWnd, -1, 0, 0, 0, 0, 3)
    End Sub '2003.8.20
    '&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
End Module
