' Traces one real ray from an object point through each surface of the current lens definition. It
' fills the shared Ray table with per-surface coordinates, direction cosines, angles and optical
' path segments, then sums the total path and, against a reference sphere, the optical path
' difference. The first hit on surface 1 comes either from the sag of surface 1 or from SKEWEP
' through the entrance-pupil plane, after which SKEW carries the ray surface by surface. The
' thickness Th(Msurf - 1) is temporarily lengthened for defocus and put back on every exit taken
' after that change, including the error handler. A call with RayInterFace = 1 stores the chief
' height and path that calls with other values then use.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.math
Imports System.IO

Partial Module ComAnalysis
    ''' <summary>
    ''' FY, FX, FZ are the object point and Yr, Xr the aim point; IAOCHK nonzero enables aperture
    ''' checks, MemoSave = 1 copies the table, and PrinFlag nonzero allows message boxes. Results
    ''' return through IERRAY(1), the error code, and IERRAY(2), the surface number; no argument is
    ''' assigned.
    ''' </summary>
    Public Sub TSKEW_AnySysMag(ByRef IW As Object, ByRef IAOCHK As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Yr As Object, ByRef Xr As Object, ByRef MemoSave As Object, ByRef PrinFlag As Object)
        '***************************************************************************************
        '   Ray tracing for any systematic optical system is performed here.
        '***************************************************************************************
        On Error GoTo PathError
        ImageOpdError = 0
        Dim YI, XI, ZI, Yri, Xri, YOBJ, XOBJ, ZOBJ, SAGT, EDGX, SaxX, SayY, SazZ, SKEWY, SKEWX As Double
        Dim CVxS, CVyS, CVzS, SxL, SyL, SzL, XD, YD, ZD As Double
        Dim RYR, AA1, F2_0, AA2, AAp, AOb1, DDD1, Bx, By, Bz, NNX, NNY, NNZ, AOai1, AK1, SIN2D1, SINR1, AOa2 As Double
        Dim SAGC, AA, BB, CC, CC1 As Double
        Dim XF, YF, ZF, RayX, RayY, RayZ, RayXa, RayYa, RayZa, RayXb, RayYb, RayZb, A112, B112 As Double
        Dim YJ1, XJ1, SS2, YP2, XP2, SAG2, ZP2, BP1 As Double
        Dim IOLD_Renamed As Double
        Dim ThSaved As Boolean = False
        Dim PRINTFLAG, IERR, I, J, ISURF, I9, I8 As Short
        Dim EMSG As String
        PRINTFLAG = PrinFlag
        IERRAY(1) = 0
        IERRAY(2) = 0

        YI = FY
        XI = FX
        ZI = FZ
        ' Aim coordinates are used as given when RayInterFace is nonzero or when aplanatic aiming
        ' applies above object NA 0.1; otherwise they are negated when the pupil plane distance
        ' Th(0) + EntPupil is negative.
        If RayInterFace <> 0 Then
            Yri = Yr
            Xri = Xr
        Else
            If AplanaticAiming = 1 And ObjNA > 0.1 Then
                Yri = Yr
                Xri = Xr
            Else
                If DEFINI.Th(0) + EntPupil < 0.0# Then
                    Yri = -Yr
                    Xri = -Xr
                Else
                    Yri = Yr
                    Xri = Xr
                End If
            End If
        End If
        YOBJ = Yri
        XOBJ = Xri

        ' With ASTOP = 0 the aim point lies on surface 1 at its sag; a sag error ends the trace
        ' charged to surface 1.
        If ASTOP = 0 Then
            Call SAGZ(1, YOBJ, XOBJ, SAGT, IERR)
            If IERR <> 0 Then
                If PRINTFLAG <> 0 Then
                    If Language = "ENG" Then
                        Call MsgBox("Ray intersects to the point at 1st surface where Sag value is not defined.", MsgBoxStyle.OkOnly)
                    Else
                        Call MsgBox("光線が第1面の『サグ値が定義できない座標』に入射しようとしています。", MsgBoxStyle.OkOnly)
                    End If
                End If
                IERRAY(1) = IERR
                IERRAY(2) = 1
                Exit Sub
            Else
                ZOBJ = SAGT
            End If
        Else
        End If

        If ASTOP = 0 Then
            ' EDGX is made negative when the axial offset is negative, so SazZ is never negative
            ' and the transverse cosines flip with it. Example: offsets (3, 0, -4) give EDGX = -5,
            ' SaxX = -0.6, SazZ = 0.8.
            EDGX = (XOBJ - XI) ^ 2 + (YOBJ - YI) ^ 2 + (DEFINI.Th(0) + ZOBJ - ZI) ^ 2
            EDGX = Math.Sqrt(EDGX)
            If DEFINI.Th(0) + ZOBJ - ZI < 0.0# Then
                EDGX = -EDGX
            End If
            SaxX = (XOBJ - XI) / EDGX
            SayY = (YOBJ - YI) / EDGX
            SazZ = (DEFINI.Th(0) + ZOBJ - ZI) / EDGX
        Else
            ' Otherwise the aim point sits on the pupil plane at axial distance Th(0) + EntPupil,
            ' shifted by PlaneYeCt, PlaneXeCt only when RayInterFace is 0 and incidence is not
            ' telecentric; with |Th(0)| of 1E+08 or more the unnegated Yr, Xr are used.
            If IncidentTelecen = 1 Then
            Else
                If RayInterFace = 0 Then
                    If (Math.Abs(DEFINI.Th(0)) < 1.0E+08) Then
                        YOBJ = Yri + PlaneYeCt
                        XOBJ = Xri + PlaneXeCt
                        If DEFINI.Th(0) + EntPupil < 0.0# Then
                            YOBJ = Yri + PlaneYeCt
                            XOBJ = Xri + PlaneXeCt
                        End If
                    Else
                        YOBJ = (Yr + PlaneYeCt)
                        XOBJ = (Xr + PlaneXeCt)
                    End If
                End If
            End If

            EDGX = (XOBJ - XI) ^ 2 + (YOBJ - YI) ^ 2 + (DEFINI.Th(0) + EntPupil) ^ 2
            EDGX = Math.Sqrt(EDGX)
            If DEFINI.Th(0) + EntPupil < 0.0# Then
                EDGX = -EDGX
            End If
            SaxX = (XOBJ - XI) / EDGX
            SayY = (YOBJ - YI) / EDGX
            SazZ = (DEFINI.Th(0) + EntPupil) / EDGX
            ' The code takes XD, YD, ZD from SKEWEP as the hit on surface 1, keeping SaxX, SayY,
            ' SazZ as the incoming direction.
            Call SKEWEP(IW, 1, SaxX, SayY, SazZ, XOBJ, YOBJ, ZOBJ, CVxS, CVyS, CVzS, SxL, SyL, SzL, XD, YD, ZD, IERR)
            XOBJ = XD
            YOBJ = YD
            ZOBJ = ZD
            If IERR <> 0 Then
                IERRAY(1) = IERR
                IERRAY(2) = 1
                Exit Sub
            End If
        End If
        ' Each skew angle is the arctangent of a transverse-to-axial cosine ratio; for backward
        ' travel (SazZ < 0) 180 is added or subtracted by the sign of the transverse cosine to
        ' reach the right half-turn. Example: SaxX = 0.6, SazZ = -0.8 gives scaled atan(-0.75)
        ' plus 180.
        SKEWY = Math.Atan(SaxX / SazZ) * 180.0# / PAIU
        SKEWX = Math.Atan(SayY / SazZ) * 180.0# / PAIU
        If SazZ < 0.0# Then
            If SaxX >= 0.0# Then SKEWY = SKEWY + 180.0#
            If SaxX < 0.0# Then SKEWY = SKEWY - 180.0#
            If SayY >= 0.0# Then SKEWX = SKEWX + 180.0#
            If SayY < 0.0# Then SKEWX = SKEWX - 180.0#
        End If
        ' Row 0 has its own layout: columns 7 and 8 both hold the arccos of SazZ and column 9 the
        ' radial height.
        Ray(0, 1) = YI
        Ray(0, 2) = XI
        Ray(0, 3) = ZI
        Ray(0, 4) = SKEWX
        Ray(0, 5) = SKEWY
        Ray(0, 7) = ArcCos(SazZ) * 180 / PAIU
        Ray(0, 8) = ArcCos(SazZ) * 180 / PAIU
        Ray(0, 9) = Math.Sqrt(YI * YI + XI * XI)
        Ray(0, 10) = SayY
        Ray(0, 11) = SaxX
        Ray(0, 12) = SazZ
        ' ThSaved tells the error handler whether this lengthening must be undone.
        IOLD_Renamed = DEFINI.Th((DEFINI.Msurf - 1))
        ThSaved = True
        DEFINI.Th((DEFINI.Msurf - 1)) = DEFINI.Th((DEFINI.Msurf - 1)) + DEFINI.Th(DEFINI.Msurf) + DefocusZ
        For I = 1 To DEFINI.Msurf
            ' After SKEW, XOBJ, YOBJ, ZOBJ are recorded as the hit on surface I, SxL, SyL, SzL as
            ' the outgoing cosines, CVxS, CVyS, CVzS as the vector for the aspheric incidence
            ' angle, and XD, YD, ZD as the next surface's point.
            Call SKEW(IW, I, SaxX, SayY, SazZ, XOBJ, YOBJ, ZOBJ, CVxS, CVyS, CVzS, SxL, SyL, SzL, XD, YD, ZD, IERR)
            Ray(I, 1) = YOBJ
            Ray(I, 2) = XOBJ
            Ray(I, 3) = ZOBJ
            RYR = Math.Sqrt(YOBJ * YOBJ + XOBJ * XOBJ)
            ' Checks run only if IAOCHK is nonzero and CaObOffFlag is not 1: with IClap set, a
            ' height above Clap plus 1E-8 fails as code 6; a positive COBS fails as code 7 unless
            ' the height exceeds it less 1E-8. Failing skips columns 4 onward of row I.
            If IAOCHK = 0 Then
            Else
                If CaObOffFlag = 1 Then
                    GoTo 2000
                End If
                If DEFINI.IClap(I) = 0 Then
                Else
                    If RYR <= DEFINI.Clap(I) + 0.00000001 Then
                        GoTo 1000
                    End If
                    IERR = 6
                    GoTo 9000
                End If
1000:
                If DEFINI.COBS(I) <= 0.0# Then
                    GoTo 2000
                End If
                If RYR > DEFINI.COBS(I) - 0.00000001 Then
                    GoTo 2000
                End If
                IERR = 7
                GoTo 9000
            End If
2000:
            If IERR = 4 Then
                Exit For
            End If
            SKEWY = Math.Atan(SxL / SzL) * 180.0# / PAIU
            SKEWX = Math.Atan(SyL / SzL) * 180.0# / PAIU
            If SzL >= 0.0# Then
            Else
                If SxL >= 0.0# Then SKEWY = SKEWY + 180.0#
                If SxL < 0.0# Then SKEWY = SKEWY - 180.0#
                If SyL >= 0.0# Then SKEWX = SKEWX + 180.0#
                If SyL < 0.0# Then SKEWX = SKEWX - 180.0#
            End If
2050:
            ' F2_0 is the cosine to the spherical normal; off axis on a surface with a conic or
            ' ASPV term it becomes the normalized dot product with CVxS, CVyS, CVzS, and a zero
            ' vector there is error 4.
            AA1 = ArcCos(SzL) * 180.0# / PAIU
            F2_0 = (-XOBJ * SaxX - YOBJ * SayY) * DEFINI.cv(I) + (1.0# - ZOBJ * DEFINI.cv(I)) * SazZ
            AA2 = XOBJ * XOBJ + YOBJ * YOBJ
            If AA2 < 0.00000001 Then
            Else
                If DEFINI.Conic(I) <> 0.0# Or DEFINI.ASPV(I, 1) <> 0.0# Or DEFINI.ASPV(I, 2) <> 0.0# Or DEFINI.ASPV(I, 3) <> 0.0# Or DEFINI.ASPV(I, 4) <> 0.0# Then
                    AAp = CVxS * CVxS + CVyS * CVyS + CVzS * CVzS
                    If AAp <= 0.0# Then
                        IERR = 4
                        Exit For
                    End If
                    F2_0 = (SaxX * CVxS + SayY * CVyS + SazZ * CVzS) / Math.Sqrt(CVxS * CVxS + CVyS * CVyS + CVzS * CVzS)
                End If
            End If
2055:
            If F2_0 > 1.0# Then F2_0 = 1.0#
            If F2_0 < -1.0# Then F2_0 = -1.0#
            AOb1 = ArcCos(F2_0) * 180.0# / PAIU
            If I > 0 And IERR = 0 Then
                DDD1 = -SaxX * XOBJ * DEFINI.cv(I) - SayY * YOBJ * DEFINI.cv(I) - SazZ * (ZOBJ * DEFINI.cv(I) - 1.0#)
                ' Bx and By are the x and y slopes of a conic sag plus terms in r^4, r^6, r^8 and
                ' r^10 weighted by ASPV(I, 1) to ASPV(I, 4); the unit normal is (-Bx, -By, 1) over
                ' its length.
                If DEFINI.Conic(I) <> 0.0# Or DEFINI.IASPV(I) <> 0 Then
                    AA2 = XOBJ * XOBJ + YOBJ * YOBJ
                    Bx = 1.0# - DEFINI.cv(I) * DEFINI.cv(I) * (DEFINI.Conic(I) + 1.0#) * AA2
                    Bx = Math.Sqrt(Bx)
                    Bx = DEFINI.cv(I) * XOBJ / Bx
                    Bx = Bx + 2.0# * XOBJ * (2.0# * DEFINI.ASPV(I, 1) * AA2)
                    Bx = Bx + 2.0# * XOBJ * (3.0# * DEFINI.ASPV(I, 2) * (AA2) ^ 2)
                    Bx = Bx + 2.0# * XOBJ * (4.0# * DEFINI.ASPV(I, 3) * (AA2) ^ 3)
                    Bx = Bx + 2.0# * XOBJ * (5.0# * DEFINI.ASPV(I, 4) * (AA2) ^ 4)
                    By = 1.0# - DEFINI.cv(I) * DEFINI.cv(I) * (DEFINI.Conic(I) + 1.0#) * (XOBJ * XOBJ + YOBJ * YOBJ)
                    By = Math.Sqrt(By)
                    By = DEFINI.cv(I) * YOBJ / By
                    By = By + 2.0# * YOBJ * (2.0# * DEFINI.ASPV(I, 1) * AA2)
                    By = By + 2.0# * YOBJ * (3.0# * DEFINI.ASPV(I, 2) * (AA2) ^ 2)
                    By = By + 2.0# * YOBJ * (4.0# * DEFINI.ASPV(I, 3) * (AA2) ^ 3)
                    By = By + 2.0# * YOBJ * (5.0# * DEFINI.ASPV(I, 4) * (AA2) ^ 4)
                    Bz = Math.Sqrt(Bx * Bx + By * By + 1.0#)
                    NNX = -Bx / Bz
                    NNY = -By / Bz
                    NNZ = 1.0# / Bz
                    DDD1 = SaxX * NNX + SayY * NNY + SazZ * NNZ
                End If
                If DDD1 > 1.0# Then DDD1 = 1.0#
                If DDD1 < -1.0# Then DDD1 = -1.0#
                AOai1 = ArcCos(DDD1) * 180.0# / PAIU
                ' AK1 multiplies the signs of both indices and of the incidence cosine, fixing the
                ' sign of the refracted cosine.
                AK1 = DEFINI.Rn((I - 1), IW) / Math.Abs(DEFINI.Rn((I - 1), IW))
                AK1 = AK1 * DEFINI.Rn(I, IW) / Math.Abs(DEFINI.Rn(I, IW))
                AK1 = AK1 * DDD1 / Math.Abs(DDD1)
                ' SIN2D1 is the squared refracted cosine from Snell's law, 1 - (n/n')^2 (1 - cos^2
                ' i); negative means total internal reflection, code 4. Example: n = 1, n' = 1.5,
                ' cos i = 0.8 gives 1 - 0.36 / 2.25 = 0.84, cosine about 0.9165.
                SIN2D1 = 1.0# - DEFINI.Rn((I - 1), IW) * DEFINI.Rn((I - 1), IW) / (DEFINI.Rn(I, IW) * DEFINI.Rn(I, IW)) * (1.0# - DDD1 * DDD1)
                If SIN2D1 < 0.0# Then
                    IERR = 4
                    Exit For
                End If
                SIN2D1 = Math.Sqrt(SIN2D1)
                SINR1 = AK1 * SIN2D1
                If SINR1 > 1.0# Then SINR1 = 1.0#
                If SINR1 < -1.0# Then SINR1 = -1.0#
                AOa2 = ArcCos(SINR1) * 180.0# / PAIU
            End If
            ' Column 7 holds the angle from F2_0, 8 the radial height, 9 the outgoing tilt, 10 to
            ' 12 outgoing cosines, 13 and 14 incidence and refraction angles; column 6 is filled
            ' by the path loop.
            Ray(I, 4) = SKEWX
            Ray(I, 5) = SKEWY
            Ray(I, 6) = 0
            Ray(I, 7) = AOb1
            Ray(I, 8) = RYR
            Ray(I, 9) = AA1
            Ray(I, 10) = SyL
            Ray(I, 11) = SxL
            Ray(I, 12) = SzL
            Ray(I, 13) = AOai1
            Ray(I, 14) = AOa2
            If I = DEFINI.Msurf Then
                Exit For
            End If
            ' The next point is stored, Z plus Th(I + 1), before the error test, so a failing
            ' transfer still records it.
            Ray((I + 1), 1) = YD
            Ray((I + 1), 2) = XD
            Ray((I + 1), 3) = ZD + DEFINI.Th((I + 1))
            If IERR <> 0 Then
                Exit For
            End If
            XOBJ = XD
            YOBJ = YD
            ZOBJ = ZD
            SaxX = SxL
            SayY = SyL
            SazZ = SzL
        Next I
9000:
        ' Code 1 is charged to the following surface. A clean trace leaves by the last-surface
        ' exit, so ISURF is then Msurf.
        ISURF = I
        If IERR = 1 Then
            ISURF = I + 1
        End If
        IERRAY(1) = IERR
        IERRAY(2) = ISURF

        ' Counts error-free traces where SysMag is not positive, the last medium's index is
        ' negative and the final Z cosine is positive.
        If SysMag <= 0 Then
            If IERR = 0 And DEFINI.Rn(DEFINI.Msurf - 1, 1) < 0.0# And Ray(DEFINI.Msurf, 12) > 0 Then
                ImageDirectionCheck = ImageDirectionCheck + 1
            End If
        End If
        Dim r1 As Double = DEFINI.Th(0)
        ' C1 is the distance from the object point to (0, 0, Th(0)); the finite-object first
        ' segment is stored minus it.
        Dim C1 As Double = Math.Sqrt(FY * FY + FX * FX + (r1 - FZ) * (r1 - FZ))

        ' For a distant object the first segment starts at the foot (CC1, CC, BB) of the
        ' perpendicular through the origin to the line of slope CoefYa through the surface-1 hit.
        ' Example: CoefYa = 0.5, hit at Y = 2 on zero sag gives CoefYb = 2, AA = -2, BB = -0.8, CC
        ' = 1.6.
        If Math.Abs(DEFINI.Th(0)) >= 1.0E+08 Then
            YOBJ = Ray(1, 1)
            XOBJ = Ray(1, 2)
            Call SAGZ(1, YOBJ, XOBJ, SAGC, IERR)
            CoefYb = YOBJ - CoefYa * SAGC
            CoefXb = XOBJ - CoefXa * SAGC
            If CoefYa <> 0.0# Then
                AA = -1.0# / CoefYa
                BB = -CoefYb / (CoefYa - AA)
                CC = CoefYa * BB + CoefYb
            Else
                BB = 0.0#
                CC = CoefYa * BB + CoefYb
            End If
            If CoefXa <> 0.0# Then
                CC1 = CoefXa * BB + CoefXb
            Else
                CC1 = CoefXa * BB + CoefXb
            End If
        End If
        ' Segments run from row J to row J + 1 in surface J + 1's frame: row J's Z loses Th(J),
        ' then DEC decenters it or CTILT transforms it. Lengths are scaled by |Rn(J, IW)| and
        ' summed into OPLttl.
        Dim IS1 As Short = ISURF - 1
        OPLttl = 0.0#
        For I = 0 To IS1
            J = I
            XF = Ray(J, 2)
            YF = Ray(J, 1)
            ZF = Ray(J, 3) - DEFINI.Th(J)
            RayX = XF
            RayY = YF
            RayZ = ZF
            If DEFINI.ITILT(J + 1) = 0 Then
                RayX = XF - DEFINI.DEC(J + 1, 2)
                RayY = YF - DEFINI.DEC(J + 1, 1)
            End If
            If DEFINI.ITILT(J + 1) <> 0 Then
                Call CTILT(J + 1, RayXa, RayYa, RayZa, XF, YF, ZF, RayXb, RayYb, RayZb, RayX, RayY, RayZ)
            End If

            If J = 0 And Math.Abs(DEFINI.Th(0)) < 1.0E+08 Then
                A112 = Ray(J + 1, 3) - RayZ
                B112 = (Ray((J + 1), 2) - RayX) ^ 2 + (Ray((J + 1), 1) - RayY) ^ 2 + A112 ^ 2
                B112 = Math.Sqrt(B112) * Math.Abs(DEFINI.Rn(J, IW))
                If A112 < 0.0# Then B112 = -B112
                Ray(J, 6) = B112 - C1
                If DEFINI.Th(0) < 0.0# Then
                    B112 = -Ray(J, 6)
                End If
            Else
                ' Continuing the example with CC1 = 0, a hit at (0, 2, 0) gives sqrt(0.16 + 0.64),
                ' about 0.894, times |Rn(0, IW)|; with CoefYa = 0 only the axial gap counts.
                If J = 0 And Math.Abs(DEFINI.Th(0)) >= 1.0E+08 Then
                    A112 = Ray(J + 1, 3) - BB
                    If CoefYa = 0.0# Then
                        B112 = A112 ^ 2
                    Else
                        B112 = (Ray((J + 1), 2) - CC1) ^ 2 + (Ray((J + 1), 1) - CC) ^ 2 + A112 ^ 2
                    End If
                    B112 = Math.Sqrt(B112) * Math.Abs(DEFINI.Rn(J, IW))
                    If A112 < 0.0# Then B112 = -B112
                    Ray(J, 6) = B112
                    If DEFINI.Th(0) < 0.0# Then B112 = -B112
                Else
                    A112 = Ray(J + 1, 3) - RayZ
                    B112 = (Ray((J + 1), 2) - RayX) ^ 2 + (Ray((J + 1), 1) - RayY) ^ 2 + A112 ^ 2
                    B112 = Math.Sqrt(B112) * Math.Abs(DEFINI.Rn(J, IW))
                    ' Intermediate segments are negated when Z travel opposes the index sign; the
                    ' image segment negates backward travel in a positive index, but forward
                    ' travel in a negative index only when SysMag is positive.
                    If J < (DEFINI.Msurf - 1) Then
                        If A112 < 0.0# And DEFINI.Rn(J, IW) > 0.0# Then
                            B112 = -B112
                        End If
                        If A112 > 0.0# And DEFINI.Rn(J, IW) < 0.0# Then B112 = -B112
                    End If
                    If J = DEFINI.Msurf - 1 Then
                        If A112 < 0.0# And DEFINI.Rn(J, IW) > 0.0# Then
                            B112 = -B112
                        End If
                        If SysMag <= 0 Then
                            If A112 > 0.0# And DEFINI.Rn(J, IW) < 0.0# Then
                                B112 = B112
                            End If
                        Else
                            If A112 > 0.0# And DEFINI.Rn(J, IW) < 0.0# Then
                                B112 = -B112
                            End If
                        End If
                    End If
                    Ray(J, 6) = B112
                End If
            End If
            OPLttl = OPLttl + Ray(J, 6)
        Next I
        ' With error code 1 or 2, the last summed segment is zeroed in the table, though it
        ' remains in OPLttl.
        If IERRAY(1) >= 1 And IERRAY(1) <= 2 Then
            Ray(IS1, 6) = 0
        End If
        Ray(DEFINI.Msurf, 6) = 0.0#
        Ray(DEFINI.Msurf, 7) = ArcCos(SzL) * 180.0# / PAIU
        ' DataMemory columns 7, 8 and 9 take Ray columns 13, 14 and 8. The image row's column 6
        ' then receives OPLttl whether or not the copy ran.
        If MemoSave = 1 Then
            For I9 = 0 To DEFINI.Msurf
                DEFINI.DataMemory(I9, 0) = Ray(I9, 0)
                DEFINI.DataMemory(I9, 1) = Ray(I9, 1)
                DEFINI.DataMemory(I9, 2) = Ray(I9, 2)
                DEFINI.DataMemory(I9, 3) = Ray(I9, 3)
                DEFINI.DataMemory(I9, 4) = Ray(I9, 4)
                DEFINI.DataMemory(I9, 5) = Ray(I9, 5)
                DEFINI.DataMemory(I9, 6) = Ray(I9, 6)
                DEFINI.DataMemory(I9, 7) = Ray(I9, 13) 'Added 2007/Mar.6 
                DEFINI.DataMemory(I9, 8) = Ray(I9, 14)
                DEFINI.DataMemory(I9, 9) = Ray(I9, 8)
                DEFINI.DataMemory(I9, 10) = Ray(I9, 10)
                DEFINI.DataMemory(I9, 11) = Ray(I9, 11)
                DEFINI.DataMemory(I9, 12) = Ray(I9, 12)
            Next I9
        End If
        DEFINI.DataMemory(DEFINI.Msurf, 6) = OPLttl
        If SysMag <= 0 Then
            If Ray((DEFINI.Msurf - 1), 6) < 0 Then
                OPLttl = OPLttl
            End If
        End If
        ' A nonzero TADexist skips the reference-sphere step after restoring the thickness.
        If DEFINI.TADexist <> 0.0# Then
            DEFINI.Th((DEFINI.Msurf - 1)) = IOLD_Renamed
            Exit Sub
        End If
        ' ChiefYa is the tangent of the last surface's X skew angle, ChiefYb the image height, and
        ' the radius comes from SphereEX, SphereLX or SphereFX by IRefSphereImgPos 0, 1 or other.
        ' OPLchief adds that radius, taken absolute when SysMag is not positive.
        If RayInterFace = 1 Then
            ChiefYa = Math.Tan(Ray(DEFINI.Msurf - 1, 4) * PAIU / 180.0#)
            ChiefYb = Ray(DEFINI.Msurf, 1)
            SphereImY = Ray(DEFINI.Msurf, 1)
            If IRefSphereImgPos = 0 Then
                SphereImR = SphereEX
            Else
                If IRefSphereImgPos = 1 Then
                    SphereImR = SphereLX
                Else
                    SphereImR = SphereFX
                End If
            End If
            If SysMag <= 0 Then
                If IRefSphereImgPos = 0 Then
                    OPLchief = OPLttl + Math.Abs(SphereEX)
                Else
                    If IRefSphereImgPos = 1 Then
                        OPLchief = OPLttl + Math.Abs(SphereLX)
                    Else
                        OPLchief = OPLttl + Math.Abs(SphereFX)
                    End If
                End If
            Else
                If IRefSphereImgPos = 0 Then
                    OPLchief = OPLttl + SphereEX
                Else
                    If IRefSphereImgPos = 1 Then
                        OPLchief = OPLttl + SphereLX
                    Else
                        OPLchief = OPLttl + SphereFX
                    End If
                End If
            End If
            OPDval = 0.0#
        End If

        ' The image point, shifted by -ChiefYb, travels along the last outgoing cosines into a
        ' temporary system: curvatures 0, 0 and -1/radius, a first gap of Th(Msurf - 1) less the
        ' last-surface sag, the radius signed by Th(Msurf - 1), and index 1 throughout.
        If RayInterFace <> 1 Then
            YOBJ = Ray(DEFINI.Msurf, 1) - ChiefYb
            XOBJ = Ray(DEFINI.Msurf, 2)
            ZOBJ = Ray(DEFINI.Msurf, 3)
            SayY = Ray((DEFINI.Msurf - 1), 10)
            SaxX = Ray((DEFINI.Msurf - 1), 11)
            SazZ = Ray((DEFINI.Msurf - 1), 12)
            DEFINI.CvTemp(0) = 0.0#
            YJ1 = Ray((DEFINI.Msurf - 1), 1)
            XJ1 = Ray((DEFINI.Msurf - 1), 2)
            Call SAGZ((DEFINI.Msurf - 1), YJ1, XJ1, SS2, IERR)

            DEFINI.ThTemp(0) = DEFINI.Th((DEFINI.Msurf - 1)) - SS2
            DEFINI.CvTemp(1) = 0.0#
            DEFINI.CvTemp(2) = 0.0#
            If IRefSphereImgPos = 0 Then
                DEFINI.ThTemp(1) = SphereEX
                If DEFINI.Th((DEFINI.Msurf - 1)) < 0.0# Then
                    DEFINI.ThTemp(1) = -DEFINI.ThTemp(1)
                End If
                If SphereEX <> 0.0# Then
                    DEFINI.CvTemp(2) = -1.0# / SphereEX
                End If
                DEFINI.ThTemp(2) = -SphereEX
            ElseIf IRefSphereImgPos = 1 Then
                DEFINI.ThTemp(1) = SphereLX
                If DEFINI.Th((DEFINI.Msurf - 1)) < 0.0# Then
                    DEFINI.ThTemp(1) = -DEFINI.ThTemp(1)
                End If
                If SphereLX <> 0.0# Then
                    DEFINI.CvTemp(2) = -1.0# / SphereLX
                End If
                DEFINI.ThTemp(2) = -SphereLX
            Else
                DEFINI.ThTemp(1) = SphereFX
                If DEFINI.Th(DEFINI.Msurf - 1) < 0.0# Then
                    DEFINI.ThTemp(1) = -DEFINI.ThTemp(1)
                End If
                If SphereFX <> 0.0# Then
                    DEFINI.CvTemp(2) = -1.0# / SphereFX
                End If
                DEFINI.ThTemp(2) = -SphereFX
            End If
            For I8 = 1 To 5
                DEFINI.RnTemp(0, I8) = 1.0#
                DEFINI.RnTemp(1, I8) = 1.0#
                DEFINI.RnTemp(2, I8) = 1.0#
            Next I8

            Dim IK As Short = 1
            ' On SKEWXP failure ImageOpdError becomes 90 and OPDval is left unchanged.
            Call SKEWXP(IW, IK, SaxX, SayY, SazZ, XOBJ, YOBJ, ZOBJ, CVxS, CVyS, CVzS, SxL, SyL, SzL, XD, YD, ZD, IERR)
            If IERR <> 0 Then
                ImageOpdError = 90
                DEFINI.Th((DEFINI.Msurf - 1)) = IOLD_Renamed
                Exit Sub
            Else
                XD = XD
                ' The sphere hit is shifted back by ChiefYb in Y and SphereImR in Z, then compared
                ' with the last-surface hit at Z = SAG2 - Th(Msurf - 1).
                YD = YD + ChiefYb
                If DEFINI.ThTemp(1) < 0.0# Then
                    ZD = ZD + SphereImR
                Else
                    ZD = ZD + SphereImR
                End If
                YP2 = Ray((DEFINI.Msurf - 1), 1)
                XP2 = Ray((DEFINI.Msurf - 1), 2)
                Call SAGZ((DEFINI.Msurf - 1), YP2, XP2, SAG2, IERR)        '2004.2.25
                ZP2 = -DEFINI.Th((DEFINI.Msurf - 1)) + SAG2
                ' 2008.8.25
                If SysMag <= 0.0 Then
                    If DEFINI.Th((DEFINI.Msurf - 1)) < 0.0# Then
                        ZP2 = -DEFINI.Th((DEFINI.Msurf - 1)) + SAG2
                    End If
                End If

                ' BP1 is the straight length between those hits, negated for positive SysMag when
                ' the sphere point lies lower in Z; OPLarbit swaps the last stored segment for it.
                BP1 = (YD - YP2) ^ 2 + (XD - XP2) ^ 2 + (ZD - ZP2) ^ 2
                BP1 = Math.Sqrt(BP1)

                If SysMag > 0 Then
                    A112 = ZD - ZP2
                    If A112 < 0.0# Then BP1 = -BP1
                End If

                OPLarbit = OPLttl - Ray((DEFINI.Msurf - 1), 6) + BP1

                ' OPDをアビトラリー面で求めるように変更　------ここから ' 200.08.07
                'Sag-difference-corrected 2010.06.17---------ここから(starting)
                If Yr = 0.0# And Xr = 0.0# Then
                    OPLarbit = OPLchief
                End If
                OPDval = -(OPLarbit - OPLchief)
                'Sag-difference-corrected 2010.06.17---------ここまで(end)
            End If
        End If
        DEFINI.Th((DEFINI.Msurf - 1)) = IOLD_Renamed
        Exit Sub
' Restores the thickness only if it was changed, closes file 9 and reports; error 76 is the
' run-time code for a path not found.
PathError:
        If ThSaved Then
            DEFINI.Th((DEFINI.Msurf - 1)) = IOLD_Renamed
        End If
        FileClose(9)
        If Language = "ENG" Then
            If Err.Number = 76 Then
                MsgBox("File Path not found - (ComAnalysis.TSKEW_AnySysMag) " & vbCrLf & EMSG, , DEFINI.AppName)
            Else
                MsgBox("Unexpected Srror--(ComAnalysis.TSKEW_AnySysMag) ", , DEFINI.AppName)
            End If
        Else
            If Err.Number = 76 Then
                MsgBox("パスが見つかりません。- " & " - (ComAnalysis.TSKEW_AnySysMag) " & vbCrLf & EMSG, , DEFINI.AppName)
            Else
                MsgBox("予期しないエラーが発生しました--(ComAnalysis.TSKEW_AnySysMag) ", , DEFINI.AppName)
            End If
        End If
    End Sub
End Module
