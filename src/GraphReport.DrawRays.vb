' Traces rays through the lens for each field point and renders a header of system values onto the
' DrawQ picture. DrawRays first traces a chief ray, then a fan of rays stepped between two
' reference heights, handing each ray to PlotSingleRay1. The tracing routines share form-wide
' state (RayInterFace, DataMemory, EntPupil, the PlaneYe/PlaneXe results), so DrawRays snapshots
' and restores that state around its work. DrawBaseQ clears DrawQ's bitmap and writes the heading,
' E.F.L., the aperture value chosen by SysApertureSpec and the Gauss image height, in English or
' Japanese.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class GraphReport
    Inherits System.Windows.Forms.Form

#Region "Draw Rays"
    ''' <summary>
    ''' Iterates the field points 1..DrawObjNbrV; for each one that has rays, it traces the chief
    ''' ray, then traces and checks the ray fan, restores DataMemory, and optionally plots. Any
    ''' failure jumps to errorblock, which resets the cursor, RayInterFace and EntPupil.
    ''' </summary>
    Private Sub DrawRays()
        Dim surf As Short, k As Short
        Dim i As Short, pu As Short, iray As Short, j As Short, iRayNo As Short
        Dim YA As Double, XA As Double, RimRayYA As Double, RimRayXA As Double
        Dim YP As Double, XP As Double, YPU As Double, XPU As Double
        Dim YPp As Double, XPp As Double, idummy As Short, idummy1 As Short
        Dim XX As Double, YY As Double, XXo As Double
        Dim OBJ_HtYtemp As Double, OBJ_HtXtemp As Double
        Dim YA0 As Double, XA0 As Double

        Dim YA1 As Double  'add 13.7.28
        Dim DataMemoryTmp(104, 12) As Object ' 19/12/05 Change  (99,11)-- >(104,12)

        Dim tempEntPup As Double
        Dim iTmpRayInterFace As Short  'add 13.09.09
        Dim PMRAY As Short, AlwaysDISPBASETG As Short, errorflag As Short

        Const PI As Double = 3.14159265358979
        ' Every runtime error lands in errorblock, so the shared state saved below is put back
        ' even when a trace routine throws.
        On Error GoTo errorblock
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' tempRayInterFace is a form-level field; both exit paths restore RayInterFace from it, so
        ' callers never see the -1 or the 1/0 values set during tracing.
        tempRayInterFace = RayInterFace
        RayInterFace = -1
        ' EntPupil is put back on both exits, so nothing the trace calls leave in it outlives this
        ' routine.
        tempEntPup = EntPupil  'add 13.06.10

        'step 1
        For i = 1 To DrawObjNbrV
            ' Field points with zero rays are skipped entirely, but control still falls through to
            ' Eeee.
            If DrawRaysNbrV(i) > 0 Then
                pu = 1  '12.24.04 add
                RayObjYtemp = DrawObjYV(i)
                RayObjXtemp = DrawObjXV(i)

                'add Mod start 13.09.03
                If ComAnalysis.RayAiming = 1 And Math.Abs(Th(0)) >= 100000000.0# Then
                    If Math.Abs(FANG * DrawObjYV(i)) >= 90.0# Then
                        If Language = "ENG" Then
                            MsgBox("Field Angle must be less than 90deg.", MsgBoxStyle.OkOnly, AppName)
                        Else
                            MsgBox("90度以上の角度が指定されました", MsgBoxStyle.OkOnly, AppName)
                        End If
                        GoTo errorblock
                    End If

                    RayObjYtemp = Math.Tan(FANG * DrawObjYV(i) * PI / 180.0#) / (Math.Tan(FANG * PI / 180.0#))
                    RayObjXtemp = 0
                End If
                'add Mod end 13.09.03

                OBJ_HtYtemp = SCY0 * RayObjYtemp
                OBJ_HtXtemp = SCY0 * RayObjXtemp

                ' XX and YY stay zero, so YA, XA, YA0 and XA0 computed from them are zero; only
                ' the RimRay limits carry real values.
                XXo = 0
                XX = 0
                YY = 0

                ' Picks the factor that scales DrawRefVL/DrawRefVU into the lower and upper fan
                ' limits: Clap(ASTOP) under ray aiming, SAY1 when ASTOP is 0, otherwise SAY0.
                If ComAnalysis.RayAiming = 1 Then
                    YA = XX * Clap(ASTOP)               'add 13.01.26
                    XA = YY * Clap(ASTOP)               'add 13.01.26
                    RimRayYA = DrawRefVL(i) * Clap(ASTOP)
                    RimRayXA = DrawRefVU(i) * Clap(ASTOP)
                ElseIf IncidentTelecen = 1 And ASTOP = 0 Then
                    YA0 = OBJ_HtYtemp  'add 13.01.26
                    XA0 = OBJ_HtXtemp
                    RimRayYA = DrawRefVL(i) * SAY1
                    RimRayXA = DrawRefVU(i) * SAY1

                ElseIf IncidentTelecen = 1 And ASTOP <> 0 Then
                    YA0 = XX * SAY0
                    XA0 = YY * SAY0
                    RimRayYA = DrawRefVL(i) * SAY0
                    RimRayXA = DrawRefVU(i) * SAY0
                Else
                    If ASTOP = 0 Then
                        YA0 = XX * SAY1
                        XA0 = YY * SAY1
                        RimRayYA = DrawRefVL(i) * SAY1
                        RimRayXA = DrawRefVU(i) * SAY1
                    Else
                        YA0 = XX * SAY0
                        XA0 = YY * SAY0
                        RimRayYA = DrawRefVL(i) * SAY0
                        RimRayXA = DrawRefVU(i) * SAY0
                    End If
                End If

                iTmpRayInterFace = RayInterFace
                RayInterFace = 1    'compute reverse

                'To ray start at last surf
                Nstop = ASTOP

                iray = 1
                j = 1
                ICENT = 1

                pu = 0

                If ASTOP >= 1 Then
                    pu = 1
                End If
                PMRAY = 0
                YPU = 0
                XPU = 0

                ' Both flags are raised only for the duration of ChiefTrace and cleared right
                ' after, so later traces run with them off.
                AlwaysDISPBASETG = 1
                ChiefErrMessageDispFlag = 1
                ChiefTrace(OBJ_HtYtemp, OBJ_HtXtemp, XXo, iray, YPU, XPU, PMRAY)
                AlwaysDISPBASETG = 0
                ChiefErrMessageDispFlag = 0

                ' A failed chief ray skips the fan and plotting for this field point, and goes
                ' straight to restoring RayInterFace.
                If ChiefRayError <> 0 Then GoTo Eeee

                'make copy for data memory
                Dim DataMemory2(104, 12) As Object
                ' Snapshot of DataMemory rows 0..Msurf, columns 0..12; it is copied back after the
                ' fan and on a fan error. This relies on Msurf not exceeding 104.
                For surf = 0 To Msurf
                    For k = 0 To 12 'add 17.11.29
                        DataMemory2(surf, k) = DataMemory(surf, k)
                    Next k                   'add 17.11.29
                Next surf

                'surface data making.
                '---------------------------
                iTmpRayInterFace = RayInterFace
                RayInterFace = 0   'compute reverse

                Dim tmpICENT As Short

                pu = 1 'add 13.02.02
                tmpICENT = 1
                j = 1
                ' Step between fan rays. E.g. limits -5 and 5 with 5 rays give a step of 2.5 and
                ' heights -5, -2.5, 0, 2.5, 5. With one ray, only RimRayYA is traced.
                YPp = RimRayXA - RimRayYA
                If DrawRaysNbrV(i) > 1 Then YPp = (RimRayXA - RimRayYA) / (DrawRaysNbrV(i) - 1)
                YA1 = RimRayYA
                ' For incident telecentric systems the fan starts at the object height instead,
                ' still advancing by the same step.
                If IncidentTelecen = 1 Then YA1 = OBJ_HtYtemp   'add 15.12.18
                XPp = 0.0
                For iRayNo = 1 To DrawRaysNbrV(i)
                    ' Under ray aiming each fan height is first converted to an aim point YP/XP.
                    ' RayStop reports it through PlaneYe/PlaneXe relative to their Ct values,
                    ' while RayStopEP returns it directly. idummy signals whether aiming
                    ' succeeded.
                    If ComAnalysis.RayAiming = 1 Then     'add 13.01.26
                        idummy = 0     'add 13.02.02
                        YA = YA1
                        XA = XPp
                        If RayAimingEasy = 0 Or RayAimingEasy = 1 Then
                            RayStop(tmpICENT, OBJ_HtYtemp, OBJ_HtXtemp, XXo, YA, XA, idummy, idummy1)
                            YP = PlaneYe - PlaneYeCt  'add 09.06.08
                            XP = PlaneXe - PlaneXeCt

                        Else  'add for ENP aiming 13.01.26
                            RayStopEP(YA, XA, YP, XP, idummy)
                        End If
                    End If
                    'To ray start at last surf
                    If ComAnalysis.RayAiming = 1 And RayAimingEasy = 0 Then
                        If idummy = 0 Then
                            TSKEW(tmpICENT, pu, OBJ_HtYtemp, OBJ_HtXtemp, XXo, YP, XP, j, idummy1)
                        End If
                    ElseIf ComAnalysis.RayAiming = 1 And RayAimingEasy = 1 Then
                        If idummy = 0 Then
                            TSKEW(tmpICENT, pu, OBJ_HtYtemp, OBJ_HtXtemp, XXo, YP, XP, j, idummy1)
                        End If
                    ElseIf ComAnalysis.RayAiming = 1 And RayAimingEasy = 2 Then
                        If idummy = 0 Then
                            TSKEW(tmpICENT, pu, OBJ_HtYtemp, OBJ_HtXtemp, XXo, YP, XP, j, idummy1)
                        End If
                    Else
                        TSKEW(tmpICENT, pu, OBJ_HtYtemp, OBJ_HtXtemp, XXo, YA1, XPp, j, idummy1)
                    End If

                    PlotSingleRay1(i, 0, errorflag)  '1: draw, 0: not draw
                    ' A bad ray restores the snapshot before aborting, so DataMemory is left as it
                    ' was before the fan.
                    If errorflag <> 0 Then
                        For surf = 0 To Msurf
                            For k = 0 To 12
                                DataMemory(surf, k) = DataMemory2(surf, k)
                            Next k
                        Next surf
                        GoTo errorblock
                    End If
                    YA1 = YA1 + YPp
                Next

                ' After the fan, one more aim is made at zero pupil coordinates, and its plane
                ' offsets are stored in YA0/XA0.
                If ComAnalysis.RayAiming = 1 And (RayAimingEasy = 0 Or RayAimingEasy = 1) Then
                    RayStop(tmpICENT, OBJ_HtYtemp, OBJ_HtXtemp, XXo, 0.0#, 0.0#, idummy, idummy1)
                    YA0 = PlaneYe - PlaneYeCt  'add 09.06.08
                    XA0 = PlaneXe - PlaneXeCt
                End If

                ' Error slots are cleared before the final plot, so faults from fan rays do not
                ' carry into it.
                IERRAY(1) = 0
                IERRAY(2) = 0

                'surface data return from Com side...
                '---------------------------
                For surf = 0 To Msurf
                    For k = 0 To 12 'add 17.11.29
                        DataMemory(surf, k) = DataMemory2(surf, k)
                    Next k                   'add 17.11.29
                Next surf

                ' When ChiefRayPlotFlag is 1, the actual drawing pass is made. errorflag checked
                ' next comes from this call, or else from the last fan ray.
                If ChiefRayPlotFlag = 1 Then  '200210.03
                    PlotSingleRay1(i, 1, errorflag) 'sbase
                End If

                If errorflag <> 0 Then GoTo errorblock
            End If
' Reached both by the normal flow and by a chief-ray failure; it restores the RayInterFace value
' captured before the chief trace.
Eeee:
            RayInterFace = iTmpRayInterFace
        Next

        RayInterFace = tempRayInterFace 'add 13.06.10
        EntPupil = tempEntPup           'add 13.06.10
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub
errorblock:
        System.Windows.Forms.Cursor.Current = Cursors.Default
        RayInterFace = tempRayInterFace 'add 13.06.10
        EntPupil = tempEntPup           'add 13.06.10
        Exit Sub
    End Sub

    ''' <summary>
    ''' Creates a bitmap matching DrawQ's client area if none exists, clears it to white, and draws
    ''' text lines whose positions come from MeasureString. The Eeee handler frees the graphics
    ''' objects and reports the error number.
    ''' </summary>
    Private Sub DrawBaseQ()
        If DrawQ.Image Is Nothing Then DrawQ.Image = New Bitmap(DrawQ.ClientRectangle.Width, DrawQ.ClientRectangle.Height)

        Dim g As Graphics = Graphics.FromImage(DrawQ.Image)
        Dim fnt As New Font("ＭＳ 明朝", 10, FontStyle.Regular)
        Dim brs1 As New SolidBrush(Color.Black)
        Dim sf As New Drawing.SizeF
        Dim d, dh, perwid As Double
        Dim buf As String

        On Error GoTo Eeee

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        g.Clear(Color.White)
        Dim Hd As String
        Dim y, ystp As Single

        Hd = Mid(LensHeadder, 1, 60)
        sf = g.MeasureString(Hd, fnt)
        perwid = sf.Width
        dh = sf.Height
        ' The left margin is half the text height; the first line sits 10 pixels from the top.
        y = dh * 0.5
        ystp = 10
        g.DrawString(Hd, fnt, Brushes.Black, y, ystp)

        'Print System Variables
        d = SysEFL
        ' Zero prints as 0.000. Magnitudes of 1000 or more, or 0.001 or less, use exponent form
        ' (e.g. 0.0005 → 5.000E-04), and the rest use fixed form (12.3456 → 12.346).
        If d = 0 Then
            buf = VB6.Format(d, "0.000")
        ElseIf Math.Abs(d) >= 1000 Or Math.Abs(d) <= 0.001 Then
            buf = VB6.Format(d, "0.000E+00")
        Else
            buf = VB6.Format(d, "0.000")
        End If

        ' The next line is placed 1.1 text heights below the heading.
        ystp = CSng(ystp + dh * 1.1)
        y = dh * 0.5
        If Language = "ENG" Then
            buf = "E.F.L. = " & buf
        Else
            buf = "焦点距離＝" & buf
        End If

        sf = g.MeasureString(buf, fnt)
        perwid = sf.Width
        g.DrawString(buf, fnt, Brushes.Black, y, ystp)
        ' x advances by the label's width, so the aperture value is drawn on the same line right
        ' after E.F.L.
        y = y + perwid

        ' SysApertureSpec picks which value is printed; any value outside 1..4 leaves d holding
        ' SysEFL and adds no label.
        If SysApertureSpec = 1 Then
            d = SAY1
        ElseIf SysApertureSpec = 2 Then
            d = ObjNA
        ElseIf SysApertureSpec = 3 Then
            d = ImgNA
        ElseIf SysApertureSpec = 4 Then
            d = FNBY
        End If

        If d = 0 Then
            buf = VB6.Format(d, "0.000")
        ElseIf Math.Abs(d) >= 1000 Or Math.Abs(d) <= 0.001 Then
            buf = VB6.Format(d, "0.000E+00")
        Else
            buf = VB6.Format(d, "0.000")
        End If

        If Language = "ENG" Then
            If SysApertureSpec = 1 Then
                buf = " Ent Beam Rad = " & buf
                g.DrawString(buf, fnt, Brushes.Black, y, ystp)

            ElseIf SysApertureSpec = 2 Then
                buf = "   Obj NA = " & buf
                g.DrawString(buf, fnt, Brushes.Black, y, ystp)

            ElseIf SysApertureSpec = 3 Then
                buf = " Img NA = " & buf
                g.DrawString(buf, fnt, Brushes.Black, y, ystp)

            ElseIf SysApertureSpec = 4 Then
                buf = "  F# = " & buf
                g.DrawString(buf, fnt, Brushes.Black, y, ystp)
            End If
        Else
            If SysApertureSpec = 1 Then
                buf = "  入射光束半径＝" & buf
                g.DrawString(buf, fnt, Brushes.Black, y, ystp)

            ElseIf SysApertureSpec = 2 Then
                buf = "  物体側NA＝" & buf
                g.DrawString(buf, fnt, Brushes.Black, y, ystp)

            ElseIf SysApertureSpec = 3 Then
                buf = "  像側NA＝" & buf
                g.DrawString(buf, fnt, Brushes.Black, y, ystp)

            ElseIf SysApertureSpec = 4 Then
                buf = "  F値＝" & buf
                g.DrawString(buf, fnt, Brushes.Black, y, ystp)
            End If

        End If

        ' The width of the labeled aperture text moves x on, ready for the Gauss image height.
        sf = g.MeasureString(buf, fnt)
        perwid = sf.Width
        g.DrawString(buf, fnt, Brushes.Black, y, ystp)
        y = y + perwid

        d = ImgHT
        If d = 0 Then
            buf = VB6.Format(d, "0.000")
        ElseIf Math.Abs(d) >= 1000 Or Math.Abs(d) <= 0.001 Then
            buf = VB6.Format(d, "0.000E+00")
        Else
            buf = VB6.Format(d, "0.000")
        End If
        If Language = "ENG" Then
            buf = " Gauss Im Ht =" & buf
        Else
            buf = "  ガウス像高＝" & buf
        End If

        g.DrawString(buf, fnt, Brushes.Black, y, ystp)

        y = y + perwid
        g.Dispose()
        fnt.Dispose()
        brs1.Dispose()
        ' Invalidate makes DrawQ repaint with the updated bitmap.
        DrawQ.Invalidate()

        System.Windows.Forms.Cursor.Current = Cursors.Default

        Exit Sub

Eeee:
        System.Windows.Forms.Cursor.Current = Cursors.Default
        g.Dispose()
        fnt.Dispose()
        brs1.Dispose()
        If Language = "ENG" Then
            ' Error 6 is the Visual Basic overflow error, reported with its own message; other
            ' errors show their number.
            If Err.Number = 6 Then
                MsgBox("Over flow  (SchemeLensDrawG --SchemeDrawBase)", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("（SchemeLensDrawG --SchemeDrawBase）Error#" & Err.Number, MsgBoxStyle.OkOnly, AppName)
            End If
        Else
            If Err.Number = 6 Then
                MsgBox("オーバーフローしました。（SchemeLensDrawG --SchemeDrawBase)", MsgBoxStyle.OkOnly, AppName)
            Else
                MsgBox("（SchemeLensDrawG --SchemeDrawBase）エラー #" & Err.Number, MsgBoxStyle.OkOnly, AppName)
            End If
        End If

    End Sub
#End Region

End Class
