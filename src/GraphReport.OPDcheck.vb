' Traces a grid of rays across the pupil for each weighted wavelength and records per-ray results
' in SpdMemory. It also keeps, per wavelength, the peak, valley and peak-to-valley OPD in
' PeakOpdCheck, ValleyOpdCheck and PVopdCheck. Each ray goes through TSKEW, and its outcome is
' read back from IERRAY, DataMemory, ChiefMemory and OPDval. NoTransFlag becomes 1 and tracing
' stops at the first weighted wavelength that passes no ray.
Option Strict Off
Option Explicit On

Partial Friend Class GraphReport
    Inherits System.Windows.Forms.Form

    Private Sub OPDcheck(ByRef NoTransFlag)
        Dim OPDm, Ycos, XYp, EXPcosUp As Double
        Dim I, LimitJ, J As Short
        Dim PupilR, Delta As Double
        Dim EXPoa, EXPob As Integer
        Dim t As Double
        Dim ndkg, EXPcos As Short

        ' ndkg is half the FFT grid and sets the number of grid steps across the pupil, and EXPcos
        ' is half of ndkg; for example, NfftGrid 64 gives ndkg 32 and EXPcos 16.
        ndkg = NfftGrid / 2
        EXPcos = ndkg / 2

        ' Cleared first so the caller reads 0 unless a wavelength transmits nothing.
        NoTransFlag = 0

        'TRACE VARIABLES
        Dim NewX0 As Double
        Dim NewY0 As Double
        Dim NewZ0 As Double
        Dim mx, mRcheck, EXPoc As Integer
        Dim pi, pi2 As Double
        Dim savingAplanaticAiming As Short
        Dim EXPDiffY, EXPDiffX As Double
        Dim newe As Short
        Dim InternalTran As Short
        Dim OldTX As Short
        Dim Ntime As Short = 0

        pi = 3.14159265358979
        pi2 = 6.28318530717958
        ' Ray aiming is switched off for this trace; the saved value is put back at the normal
        ' end, on an image OPD error, when no ray is transmitted and in the error handler.
        savingAplanaticAiming = RayInterFace
        RayInterFace = 0
        PeakOpd = 0
        ValleyOpd = 0

        On Error GoTo OPDcheck1

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        NewX0 = RayObjYV * SCY0
        NewY0 = RayObjXV * SCY0
        NewZ0 = RayObjZV * SCY0

        Nstop = ASTOP
        newe = 1
        InternalTran = 1
        OldTX = 0

        ' The pupil radius comes from SAY1 when ASTOP is 0, otherwise from SAY0, and Delta makes
        ' ndkg steps span the diameter; PupilR 10 with ndkg 32 gives Delta 0.625.
        If ASTOP = 0 Then
            PupilR = SAY1 * EntPupilScale
            Delta = PupilR / (0.5 * ndkg)
        Else
            PupilR = SAY0 * EntPupilScale
            Delta = PupilR / (0.5 * ndkg)
        End If

        EXPDiffY = Delta
        EXPDiffX = Delta 'Used only for Aplanatic aiming for X and Y direction

        Dim Xcos, YcosU, XcosU As Double
        ' Aplanatic aiming applies only when ObjNA also exceeds 0.1, and the steps then become
        ' direction-cosine increments that reach the upper limit from the centre in EXPcos steps.
        If AplanaticAiming = 1 And ObjNA > 0.1 Then
            Ycos = YcosLo
            YcosU = YcosUp
            Xcos = XcosLo
            XcosU = XcosUp

            EXPDiffY = (YcosU - YcosCen) / EXPcos
            EXPDiffX = (XcosU - XcosCen) / EXPcos
        End If

        ' Every wavelength from 1 to Nwave is traced when SPDwaveNbr is 0; otherwise only
        ' wavelength 1 is traced.
        If SPDwaveNbr = 0 Then
            I = 1
            LimitJ = Nwave
        Else
            I = 1
            LimitJ = 1
        End If

        Dim fx As Double
        Dim EXPtX, S, CenterS As Short
        Dim cosN As Double

        For J = I To LimitJ  'Wavelength loop

            PeakOpdCheck(J) = 0
            ValleyOpdCheck(J) = 0
            PVopdCheck(J) = 0

            ' A zero-weight wavelength is skipped and keeps the zeroed check values set just
            ' above.
            If WaveWgt(J) = 0 Then GoTo NextJ2

            mRcheck = 0
            mx = 0 'Number of rays

            If AplanaticAiming = 0 Or ObjNA <= 0.1 Then

                If IncidentTelecen = 1 Then
                    ' Starting half a step before the edge makes the first increment land on a
                    ' cell centre: PupilR 10 and Delta 0.625 give -9.6875 on the first pass, and
                    ' the telecentric case shifts the grid onto the object point.
                    OPDm = NewX0 - PupilR - Delta * 0.5
                Else
                    OPDm = -PupilR - Delta * 0.5
                End If
            Else
                XYp = Ycos - EXPDiffY * 0.5
                EXPcosUp = -EXPDiffX * 0.5
            End If

            EXPtX = 0
            ' The outer loop runs ndkg times along the OPDm direction.
            Do Until EXPtX + 1 > ndkg

                If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                    OPDm = OPDm + Delta
                    If IncidentTelecen = 1 Then
                        t = NewY0 - Delta * 0.5
                    Else
                        t = -Delta * 0.5
                    End If

                Else
                    XYp = XYp + EXPDiffY
                    ' Reset for each column so the inner loop starts half a step below zero.
                    EXPcosUp = -EXPDiffX * 0.5

                    'Calculate the object ray
                    cosN = System.Math.Sqrt(1 - (XYp ^ 2 + EXPcosUp ^ 2))
                    ' The cosine takes the sign of Th(0)+EntPupil, so the projections below land
                    ' on the correct side of the object point.
                    If Th(0) + EntPupil < 0 Then cosN = -cosN

                    OPDm = (Th(0) + EntPupil) * XYp / cosN + NewX0
                    t = (Th(0) + EntPupil) * EXPcosUp / cosN + NewY0
                End If

                EXPtX = EXPtX + 1

                S = EXPcos
                CenterS = EXPcos + 1
                ' S runs from EXPcos up to ndkg-1, so only ndkg-EXPcos rows are traced; with ndkg
                ' 32, 16 rows with t at Delta/2, 3·Delta/2 and so on cover only the positive-t
                ' half of the pupil.
                Do Until S + 1 > ndkg

                    If AplanaticAiming = 0 Or ObjNA <= 0.1 Then
                        t = t + Delta
                    Else
                        EXPcosUp = EXPcosUp + EXPDiffX

                        'Calculate the object ray
                        cosN = System.Math.Sqrt(1 - (XYp ^ 2 + EXPcosUp ^ 2))
                        If Th(0) + EntPupil < 0 Then cosN = -cosN

                        OPDm = (Th(0) + EntPupil) * XYp / cosN + NewX0
                        t = (Th(0) + EntPupil) * EXPcosUp / cosN + NewY0
                    End If

                    If IncidentTelecen = 1 Then
                        fx = System.Math.Sqrt((t - NewY0) ^ 2 + (OPDm - NewX0) ^ 2)
                    Else
                        fx = System.Math.Sqrt(t * t + OPDm * OPDm)
                    End If

                    S = S + 1

                    ' Only points inside the circular pupil are traced, and mRcheck numbers them.
                    If fx <= PupilR Then
                        mRcheck = mRcheck + 1

                        ' Marks the slot before tracing; it is then overwritten with 0 for a
                        ' transmitted ray or with IERRAY(2) otherwise.
                        SpdMemory(mRcheck, 0) = -99
                        OldTX = 0

                        TSKEW(J, newe, NewX0, NewY0, NewZ0, OPDm, t, InternalTran, OldTX)

                        If ImageOPDerror Then
                            RayInterFace = savingAplanaticAiming
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            Exit Sub
                        End If

                        If IERRAY(1) = 0 Then  'Ray hitting all surfaces?

                            'Code number = 0 means a ray that hits the image surface

                            mx = mx + 1
                            SpdMemory(mRcheck, 0) = 0
                            SpdMemory(mRcheck, 1) = OPDm
                            SpdMemory(mRcheck, 2) = t
                            ' In aplanatic mode the grid indices replace the coordinates: the
                            ' column is EXPtX, counting from 1, and the row is S-EXPcos, also
                            ' counting from 1.
                            If AplanaticAiming = 1 And ObjNA > 0.1 Then
                                SpdMemory(mRcheck, 1) = EXPtX
                                SpdMemory(mRcheck, 2) = S - EXPcos
                            End If
                            ' Columns 3 and 4 hold the image offset from the chief ray, column 5
                            ' the OPD, and columns 6 to 8 copy DataMemory columns 10 to 12 of
                            ' Msurf.
                            SpdMemory(mRcheck, 3) = DataMemory(Msurf, 1) - ChiefMemory(1)
                            SpdMemory(mRcheck, 4) = DataMemory(Msurf, 2) - ChiefMemory(2)
                            SpdMemory(mRcheck, 5) = OPDval
                            SpdMemory(mRcheck, 6) = DataMemory(Msurf, 10)
                            SpdMemory(mRcheck, 7) = DataMemory(Msurf, 11)
                            SpdMemory(mRcheck, 8) = DataMemory(Msurf, 12)

                            ' mx restarts at 0 for each wavelength, so the first transmitted ray
                            ' re-seeds both extremes before any comparison is made.
                            If mx = 1 Then

                                PeakOpd = OPDval
                                ValleyOpd = OPDval
                            Else
                                If PeakOpd < OPDval Then PeakOpd = OPDval
                                If ValleyOpd > OPDval Then ValleyOpd = OPDval
                            End If
                        Else
                            ' store SpdMemory(mRcheck, 0) code Nsurf with IERRAY(2)
                            SpdMemory(mRcheck, 0) = IERRAY(2)

                        End If 'Ray hitting all surfaces?

                    End If          'A ray hitting a surface?

                Loop      ' Y-pupil

            Loop          ' X-pupil

            EXPoa = mRcheck
            EXPob = mx

            ' mRcheck counts the traced points inside the pupil, and mx counts those that reached
            ' the image.
            If EXPob <= 0 Then

                NoTransFlag = 1
                RayInterFace = savingAplanaticAiming
                System.Windows.Forms.Cursor.Current = Cursors.Default
                ' The message is not shown when the saved aiming value is 7.
                If savingAplanaticAiming <> 7 Then
                    MsgBox("透過光線がありません(opdcheck)", MsgBoxStyle.OkOnly, AppName)
                End If
                Exit Sub

            End If

            PeakOpdCheck(J) = PeakOpd
            ValleyOpdCheck(J) = ValleyOpd
            ' Peak minus valley gives the wavelength's peak-to-valley OPD.
            PVopdCheck(J) = PeakOpd - ValleyOpd

NextJ2:
        Next J

        EXPoc = 0

        System.Windows.Forms.Cursor.Current = Cursors.Default

        RayInterFace = savingAplanaticAiming

        Exit Sub

OPDcheck1:
        RayInterFace = savingAplanaticAiming

        ' The handler records the wavelength index, closes file number 9 and reports in the
        ' language set by Language.
        Ntime = J

        System.Windows.Forms.Cursor.Current = Cursors.Default

        FileClose(9)

        If Language = "ENG" Then
            MsgBox("Unexpected error.--RayEval1-OPDcheck", MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました--RayEval1-OPDcheck", MsgBoxStyle.OkOnly, AppName)
        End If
        Exit Sub

    End Sub
End Class
