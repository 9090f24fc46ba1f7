' Traces one ray from the object point (FY, FX, FZ) through surfaces 1 to DEFINI.Msurf, aimed at
' (Yr, Xr) either directly on surface 1 or, when ASTOP is nonzero, through the entrance pupil via
' SKEWEP. Each surface gets a row in the shared Ray array holding its intersection point,
' direction angles, incidence angles and direction cosines. A second pass over the finished rows
' adds up the optical path of each segment into Ray(K,6) and OPLttl. The stop code and stop
' surface are returned in IERRAY(1) and IERRAY(2). DEFINI.Th(Msurf-1) is lengthened for the trace
' and restored on the normal exit and in the error handler.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ComAnalysis

    Public Sub TSKEW_forOptim(ByRef IW As Object, ByRef IAOCHK As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Yr As Object, ByRef Xr As Object, ByRef MemoSave As Object, ByRef PrinFlag As Object)
        On Error GoTo GridErr
        ImageOpdError = 0

        '-------------------------------------------------------------------
        'Subroutin is used for tangental ray tracing in Optmization analysis
        '-------------------------------------------------------------------

        Dim I, J, KZ As Double
        Dim PI As Double = PAIU

        'Declaration

        Dim RSINP, RCOS, RS, RH As Double
        Dim SA, SBP, SAP As Double
        Dim Yr0, Xr0 As Double
        Dim SAG1, TH11, RV, EPDAD As Double
        Dim NormX, NormY, NormZ As Double
        Dim XSI, YSI, RJSP As Double
        Dim XT, YT, ZT As Double
        Dim AOI, AOI_Global, LNG, DLO As Double
        Dim SIF0, SIF1, SIF2, SIF312, SNX, SNY, SNZ As Double
        Dim DOT, ANGL, AOI2P, AOI3P_Fac, DOT2P, ANGLP As Double
        Dim ISTOP As Short
        Dim K, K1, KEnd, K_PLUS As Short
        Dim rn1, sqrt_epd As Double
        Dim SAGR, CoefP, XCross, YCross, ZCross As Double
        Dim XLoc, YLoc, ZLoc, XPG_TltUpdate, YPG_TltUpdate, ZPG_TltUpdate As Double
        Dim AZNew, ANNew, APNew, BZNew, BNNew, BPNew As Double
        Dim RXSY_Old, OPLA As Double
        Dim JTIR As Short
        Dim ErrPath As String
        Const bb = 0.00000001

        ' Message boxes for an undefined first-surface sag appear only when PrinFlag is nonzero,
        ' so optimization loops can run silently.
        Dim IPRN As Short = PrinFlag

        ' Both status slots are cleared first; the early first-surface exits set them to the stop
        ' code and surface 1, otherwise the block at label 9000 overwrites them.
        IERRAY(1) = 0
        IERRAY(2) = 0
        ' Saved here as well as before the thickness change, so the error handler restores a
        ' sensible value even if an error is raised before that point.
        EPDAD = DEFINI.Th(DEFINI.Msurf - 1)

        ' I, J, KZ are the object point as Y, X, Z, the same column order used in every Ray row.
        I = FY
        J = FX
        KZ = FZ

        '---------------------------------------------------------------------------------------------
        '2012 3/7 Modify to work tracing with Finite object distance at which the Mirror Convergence
        '---------------------------------------------------------------------------------------------
        If RayInterFace <> 0 Then
            ' With RayInterFace set, or with aplanatic aiming at ObjNA above 0.1, the aim point is
            ' used as given.
            Yr0 = Yr
            Xr0 = Xr
        ElseIf (AplanaticAiming = 1) And (ObjNA > 0.1#) Then 'Conditions adopted at 2013/02/27
            'Neglect for both Aplanatic or NaBu Aiming conditions
            Yr0 = Yr
            Xr0 = Xr
        Else
            ' Otherwise, when the object and entrance pupil lie on opposite sides (Th(0)+EntPupil
            ' < 0), the aim point is mirrored through the axis, e.g. Yr=2, Xr=-1 gives Yr0=-2,
            ' Xr0=1.
            If (DEFINI.Th(0) + EntPupil < 0) Then
                Yr0 = -Yr
                Xr0 = -Xr
            Else
                Yr0 = Yr
                Xr0 = Xr
            End If
        End If

        Dim RYp As Double = Yr0
        Dim RXp As Double = Xr0

        '1st surface Sag at input point
        If ASTOP = 0 Then

            ' SAGZ returns the sag of surface 1 at the aim point in RV; a nonzero ISTOP means the
            ' sag is undefined there.
            Call SAGZ(1, RYp, RXp, RV, ISTOP)
            If ISTOP <> 0 Then
                If IPRN <> 0 Then
                    If Language = "ENG" Then
                        MsgBox("Ray intersects to the point at 1st surface where Sag value is not defined.", MsgBoxStyle.OkOnly)
                    Else
                        MsgBox("光線が第1面の『サグ値が定義できない座標』に入射しようとしています。", MsgBoxStyle.OkOnly)
                    End If
                End If
                ' This returns before the thickness change, so nothing needs restoring. The stop
                ' is reported on surface 1.
                IERRAY(1) = ISTOP
                IERRAY(2) = 1
                Exit Sub
            Else
                SAG1 = RV
            End If
        End If

        'Distance between surfaces
        If ASTOP = 0 Then
            ' RS is the distance from the object point to the aim point on surface 1. It is
            ' negated when the axial span is negative, so SAP never comes out negative. Example:
            ' span 4 and transverse offset 3 give RS=5, SA=0.6, SAP=0.8; span -4 gives RS=-5,
            ' SA=-0.6, SAP=0.8.
            RS = (RXp - J) ^ 2.0# + (RYp - I) ^ 2.0# + (DEFINI.Th(0) + SAG1 - KZ) ^ 2.0#
            RS = Math.Sqrt(RS)
            If (DEFINI.Th(0) + SAG1 - KZ) < 0.0# Then RS = -RS
            SBP = (RXp - J) / RS : SA = (RYp - I) / RS : SAP = (DEFINI.Th(0) + SAG1 - KZ) / RS
        Else
            ' In pupil aiming the target plane is EntPupil beyond Th(0). Unless the front is
            ' telecentric, the PlaneYeCt/PlaneXeCt offsets are added, using the unmirrored Yr, Xr
            ' when |Th(0)| is 1e8 or more.
            TH11 = EntPupil
            If IncidentTelecen = 1 Then 'IncidentTelecen = 1 Means Optical system has telececntric in the front group.
            Else
                'Changed at 2010/2/10
                'according to drawing sketchs of 'Aiming Law of input beam 3rd draw.doc'
                'in the folder picutures in this application
                If RayInterFace = 0 Then
                    'When RayInterFace  = 0
                    If System.Math.Abs(DEFINI.Th(0)) < CDbl(100000000) Then
                        RYp = Yr0 + PlaneYeCt
                        RXp = Xr0 + PlaneXeCt
                        If (DEFINI.Th(0) + EntPupil < 0#) Then
                            RYp = Yr0 + PlaneYeCt
                            RXp = Xr0 + PlaneXeCt
                        End If
                    Else
                        RYp = Yr + PlaneYeCt
                        RXp = Xr + PlaneXeCt
                    End If
                End If
            End If

            '1st surface coordinate after correted distortion
            RS = (RXp - J) ^ 2.0# + (RYp - I) ^ 2.0# + (DEFINI.Th(0) + TH11) ^ 2.0#
            RS = Math.Sqrt(RS)
            If (DEFINI.Th(0) + TH11) < 0.0# Then RS = -RS
            ' The same signed-distance rule as the direct case, with the axial span fixed at
            ' Th(0)+TH11.
            SBP = (RXp - J) / RS : SA = (RYp - I) / RS : SAP = (DEFINI.Th(0) + TH11) / RS

            'Code is slightly different from TSKP
            Call SKEWEP(IW, 1, SBP, SA, SAP, RXp, RYp, SAG1, NormX, NormY, NormZ, XSI, YSI, RJSP, XT, YT, ZT, ISTOP)

            'After Skew Tracing
            RXp = XT : RYp = YT : SAG1 = ZT
            ' SKEWEP's point XT, YT, ZT on surface 1 becomes the start of the surface loop; a stop
            ' here is reported on surface 1.
            If ISTOP <> 0 Then
                IERRAY(1) = ISTOP
                IERRAY(2) = 1
                'The code is different from TSKEW at here
                Exit Sub
            End If
        End If

        '1st surface ray aiming angle calculation
        RSINP = Math.Atan(SBP / SAP) * 180.0# / PI
        RCOS = Math.Atan(SA / SAP) * 180.0# / PI
        If SAP < 0.0# Then
            If SBP >= 0.0# Then RSINP = RSINP + 180.0#
            If SBP < 0.0# Then RSINP = RSINP - 180.0#
            If SA >= 0.0# Then RCOS = RCOS + 180.0#
            If SA < 0.0# Then RCOS = RCOS - 180.0#
        End If
        ' Row 0 describes the object point: columns 4 and 5 hold the launch angles, 7 and 8 both
        ' hold the angle from the axis, 9 holds the radial height, and 10 to 12 hold the direction
        ' cosines.
        Ray(0, 1) = I  'YO Input Y an X coordinate
        Ray(0, 2) = J
        Ray(0, 3) = KZ
        Ray(0, 4) = RCOS
        Ray(0, 5) = RSINP
        Ray(0, 7) = ArcCos(SAP) * 180 / PI
        Ray(0, 8) = ArcCos(SAP) * 180 / PI
        Ray(0, 9) = Math.Sqrt(I * I + J * J)
        Ray(0, 10) = SA  'UYo
        Ray(0, 11) = SBP  'UXo
        Ray(0, 12) = SAP  'UZo

        '---------------------------------------
        'Starting optical surface ray tracing
        '---------------------------------------

        'Conversion to Z axis back to the mirror vertex from intersected point
        'This code corresponds to zth TSKP
        EPDAD = DEFINI.Th(DEFINI.Msurf - 1)
        ' The last gap is lengthened by Th(Msurf) and DefocusZ so the final segment ends on the
        ' defocused image plane, e.g. 50 + 2 + 0.1 = 52.1. It is put back at label 9000's exit and
        ' in GridErr.
        DEFINI.Th(DEFINI.Msurf - 1) = DEFINI.Th(DEFINI.Msurf - 1) + DEFINI.Th(DEFINI.Msurf) + DefocusZ

        For K = 1 To DEFINI.Msurf
            ' SKEW takes the current point and direction at surface K and returns the outgoing
            ' direction XSI, YSI, RJSP, the surface normal and the point XT, YT, ZT on the next
            ' surface. Row K keeps the point before it is replaced.
            Call SKEW(IW, K, SBP, SA, SAP, RXp, RYp, SAG1, NormX, NormY, NormZ, XSI, YSI, RJSP, XT, YT, ZT, ISTOP)
            Ray(K, 1) = RYp  'YI for Optimization must be stored as Y & X coordinate
            Ray(K, 2) = RXp
            Ray(K, 3) = SAG1
            RH = Math.Sqrt(RYp * RYp + RXp * RXp)
            ' Aperture checks run only when IAOCHK is nonzero and CaObOffFlag is not 1. Clap is an
            ' outer radius giving stop 6 and a positive COBS is an inner radius giving stop 7,
            ' both with the bb tolerance. Example: Clap=10 still passes RH=10.000000005.
            If IAOCHK = 0 Then
            ElseIf CaObOffFlag = 1 Then 'Vignetting caluclation is ignored for loreal averaging
                GoTo 2000
            Else
                'Clap must be first to check
                If DEFINI.IClap(K) = 0 Then
                ElseIf RH <= DEFINI.Clap(K) + bb Then
                    'Correct - do nothing
                Else
                    ISTOP = 6
                    GoTo 9000
                End If
1000:
                'You should not use COBS for special type,for example. roof-mirror optical system, This type is not counted in Long Mirror Telescope, so this code is not added at 2011/07/18
                If DEFINI.COBS(K) <= 0 Then
                    'Correct - do nothing
                ElseIf RH > DEFINI.COBS(K) - bb Then 'When COBS is negative, evaluatio this line is very confusing
                    'Correct - do nothing
                Else
                    ISTOP = 7
                    GoTo 9000
                End If
            End If
2000:
            ' Stop 4 from SKEW leaves the loop before any angle is computed from an invalid
            ' direction.
            If (ISTOP = 4) Then GoTo 9000
            ' The same ±180 correction as at the object, applied to the outgoing direction.
            RSINP = Math.Atan(XSI / RJSP) * 180.0# / PI
            RCOS = Math.Atan(YSI / RJSP) * 180.0# / PI

            If (RJSP >= 0.0#) Then
            Else
                If (XSI >= 0.0#) Then RSINP = RSINP + 180.0#
                If (XSI < 0.0#) Then RSINP = RSINP - 180.0#
                If (YSI >= 0.0#) Then RCOS = RCOS + 180.0#
                If (YSI < 0.0#) Then RCOS = RCOS - 180.0#
            End If
            '2050:
            AOI_Global = ArcCos(RJSP) * 180.0# / PI
            ' The default LNG is the incidence cosine against a spherical normal built from cv.
            ' Near the axis (DLO < bb) it is kept; otherwise, for conic or aspheric surfaces, it
            ' is replaced by the cosine against SKEW's normal, and a zero-length normal gives stop
            ' 4.
            LNG = (-RXp * SBP - RYp * SA) * DEFINI.cv(K) + (1.0# - SAG1 * DEFINI.cv(K)) * SAP
            DLO = RXp * RXp + RYp * RYp
            If DLO < bb Then
            Else
                If DEFINI.Conic(K) <> 0 Or DEFINI.ASPV(K, 1) <> 0 Or DEFINI.ASPV(K, 2) <> 0 Or DEFINI.ASPV(K, 3) <> 0 Or DEFINI.ASPV(K, 4) <> 0 Then
                    SIF0 = NormX * NormX + NormY * NormY + NormZ * NormZ
                    If SIF0 <= 0 Then
                        ISTOP = 4
                        GoTo 9000
                    End If
                    LNG = (SBP * NormX + SA * NormY + SAP * NormZ) / Math.Sqrt(NormX * NormX + NormY * NormY + NormZ * NormZ)
                End If
            End If

            '2055:
            If LNG > 1.0# Then
                ' Clamping keeps ArcCos inside its domain when rounding pushes a cosine slightly
                ' past ±1.
                LNG = 1.0#
            End If
            If LNG < -1.0# Then LNG = -1.0#
            AOI = ArcCos(LNG) * 180.0# / PI

            If K > 0 And ISTOP = 0 Then
                ' DOT is recomputed from the analytic surface slope. SIF1 and SIF2 are dz/dx and
                ' dz/dy: the conic term plus the derivatives of ASPV(K,1..4)·r^4 to r^10; e.g.
                ' A·r^4 gives 2x·(2A·DLO). The normal is then (-SIF1, -SIF2, 1) over its length.
                DOT = -SBP * RXp * DEFINI.cv(K) - SA * RYp * DEFINI.cv(K) - SAP * (SAG1 * DEFINI.cv(K) - 1.0#)
                If (DEFINI.Conic(K) <> 0) Or (DEFINI.IASPV(K) <> 0) Then
                    DLO = RXp * RXp + RYp * RYp
                    SIF1 = 1.0# - DEFINI.cv(K) * DEFINI.cv(K) * (DEFINI.Conic(K) + 1.0#) * DLO
                    SIF1 = Math.Sqrt(SIF1)
                    SIF1 = DEFINI.cv(K) * RXp / SIF1
                    SIF1 = SIF1 + 2.0# * RXp * (2.0# * DEFINI.ASPV(K, 1) * (DLO))
                    SIF1 = SIF1 + 2.0# * RXp * (3.0# * DEFINI.ASPV(K, 2) * (DLO ^ 2.0#))
                    SIF1 = SIF1 + 2.0# * RXp * (4.0# * DEFINI.ASPV(K, 3) * (DLO ^ 3.0#))
                    SIF1 = SIF1 + 2.0# * RXp * (5.0# * DEFINI.ASPV(K, 4) * (DLO ^ 4.0#))
                    SIF2 = 1.0# - DEFINI.cv(K) * DEFINI.cv(K) * (DEFINI.Conic(K) + 1.0#) * (RXp * RXp + RYp * RYp)
                    SIF2 = Math.Sqrt(SIF2)
                    SIF2 = DEFINI.cv(K) * RYp / SIF2
                    SIF2 = SIF2 + 2.0# * RYp * (2.0# * DEFINI.ASPV(K, 1) * (DLO))
                    SIF2 = SIF2 + 2.0# * RYp * (3.0# * DEFINI.ASPV(K, 2) * (DLO ^ 2.0#))
                    SIF2 = SIF2 + 2.0# * RYp * (4.0# * DEFINI.ASPV(K, 3) * (DLO ^ 3.0#))
                    SIF2 = SIF2 + 2.0# * RYp * (5.0# * DEFINI.ASPV(K, 4) * (DLO ^ 4.0#))
                    SIF312 = Math.Sqrt(SIF1 * SIF1 + SIF2 * SIF2 + 1.0#)
                    SNX = -SIF1 / SIF312
                    SNY = -SIF2 / SIF312
                    SNZ = 1.0# / SIF312
                    DOT = SBP * SNX + SA * SNY + SAP * SNZ
                End If
                If DOT > 1.0# Then DOT = 1.0#
                If DOT < -1.0# Then DOT = -1.0#

                ANGL = ArcCos(DOT) * 180.0# / PI
                ' AOI2P is the sign, ±1, made from both indices and DOT. AOI3P_Fac applies Snell's
                ' law with the column-1 indices; when it is negative there is no refracted ray,
                ' e.g. n=1.5, n'=1, DOT=0.6 gives 1-2.25·0.64 = -0.44, so stop 4.
                AOI2P = (DEFINI.Rn(K - 1, 1) / Math.Abs(DEFINI.Rn(K - 1, 1))) * DEFINI.Rn(K, 1) / Math.Abs(DEFINI.Rn(K, 1)) * DOT / Math.Abs(DOT)
                AOI3P_Fac = 1.0# - (DEFINI.Rn(K - 1, 1) * DEFINI.Rn(K - 1, 1)) / (DEFINI.Rn(K, 1) * DEFINI.Rn(K, 1)) * (1.0# - DOT * DOT)
                If AOI3P_Fac < 0.0# Then
                    ISTOP = 4
                    GoTo 9000
                End If
                AOI3P_Fac = Math.Sqrt(AOI3P_Fac)
                DOT2P = AOI2P * AOI3P_Fac

                If (DOT2P > 1.0#) Then DOT2P = 1.0#
                If (DOT2P < -1.0#) Then DOT2P = -1.0#
                ANGLP = ArcCos(DOT2P) * 180.0# / PI
            End If

            'N direction of incident aiming beam calculation
            '===============================================
            Ray(K, 4) = RCOS
            Ray(K, 5) = RSINP
            Ray(K, 6) = 0     'Pure Opl 6
            Ray(K, 7) = AOI  'AOI 7
            Ray(K, 8) = RH
            Ray(K, 9) = AOI_Global
            Ray(K, 10) = YSI  'YSI
            Ray(K, 11) = XSI  'XSI
            Ray(K, 12) = RJSP
            Ray(K, 13) = ANGL
            Ray(K, 14) = ANGLP
            ' The last surface leaves the loop before writing row K+1, which would lie past Msurf.
            If K = DEFINI.Msurf Then Exit For

            ' The next row is filled before the stop test, so the point where SKEW stopped is
            ' kept; adding Th(K+1) turns ZT into the row's Z coordinate.
            Ray(K + 1, 1) = YT
            Ray(K + 1, 2) = XT
            Ray(K + 1, 3) = ZT + DEFINI.Th(K + 1)
            If ISTOP <> 0 Then Exit For
            RXp = XT
            RYp = YT
            SAG1 = ZT
            'At previouse surface, I forgot to make set SBP,SA,SAP for next surface.
            SBP = XSI
            SA = YSI
            SAP = RJSP
        Next K

9000:
        ' When the loop ends at the last surface K equals Msurf; stop code 1 is reported on the
        ' following surface.
        K1 = K  'multistops not appplied
        If (ISTOP = 1) Then K1 = CShort(K + 1)
        IERRAY(1) = ISTOP : IERRAY(2) = K1
        'SysMag is Height-for-height basis
        If SysMag <= 0.0# Then
            ' The counter rises only for an untruncated trace with a negative last-space index and
            ' a positive final Z cosine, and only when SysMag is not positive.
            If ISTOP = 0 And (DEFINI.Rn(DEFINI.Msurf - 1, 1) < 0.0#) And (Ray(DEFINI.Msurf, 12) > 0.0#) Then
                ImageDirectionCheck = ImageDirectionCheck + 1
            End If
        End If
        '-----------------------------------------------------------------------
        'Optical path by light accumlation [Compensation of optical path calculation mistake at immersion optics 2013/11/15]
        '-----------------------------------------------------------------------
        rn1 = DEFINI.Th(0)
        ' sqrt_epd is the distance from the object point to the axial point at z=Th(0); it is
        ' subtracted from the first segment for a finite object.
        sqrt_epd = Math.Sqrt(CDbl(FY * FY + FX * FX + (rn1 - FZ) * (rn1 - FZ)))
        '2012 3/7 Modified to work excuting with Finite object distance at which
        'the Radius of Sphere Sag is not infinity but 'PlaneCurvature
        If System.Math.Abs(DEFINI.Th(0)) >= CDbl(100000000) Then
            ' For an object at 1e8 or more, the first segment is measured from a reference point
            ' instead. In the Y-Z plane the ray line is y = CoefYa·z + CoefYb through the surface
            ' 1 point, and ZCross, YCross is where it meets the perpendicular line y = CoefP·z
            ' through the origin. With CoefYa = 0, ZCross = 0 and YCross = CoefYb.
            RYp = Ray(1, 1)
            RXp = Ray(1, 2)
            Call SAGZ(1, RYp, RXp, SAGR, ISTOP)
            CoefYb = RYp - CoefYa * SAGR
            CoefXb = RXp - CoefXa * SAGR
            If CoefYa <> 0.0# Then
                CoefP = -1.0# / CoefYa
                ZCross = -CoefYb / (CoefYa - CoefP)
                YCross = CoefYa * ZCross + CoefYb
            Else
                ZCross = 0.0#
                YCross = CoefYa * ZCross + CoefYb
            End If
            If CoefXa <> 0.0# Then
                XCross = CoefXa * ZCross + CoefXb
            Else
                XCross = CoefXa * ZCross + CoefXb
            End If
        End If

        ' Only segments in front of the reported surface are summed, e.g. a full trace with
        ' K1=Msurf sums rows 0 to Msurf-1.
        KEnd = CShort(K1 - 1)
        OPLttl = 0.0#
        For K = 0 To KEnd
            K_PLUS = K
            XLoc = Ray(K_PLUS, 2)
            YLoc = Ray(K_PLUS, 1)
            ' Subtracting Th(K) gives the row's local Z. Untilted surfaces only shift by DEC of
            ' the next surface, while tilted ones pass through CTILT, which returns the start
            ' point used for the segment length.
            ZLoc = Ray(K_PLUS, 3) - DEFINI.Th(K_PLUS)
            XPG_TltUpdate = XLoc
            YPG_TltUpdate = YLoc
            ZPG_TltUpdate = ZLoc
            If DEFINI.ITILT(K_PLUS + 1) = 0 Then
                XPG_TltUpdate = XLoc - DEFINI.DEC(K_PLUS + 1, 2)
                YPG_TltUpdate = YLoc - DEFINI.DEC(K_PLUS + 1, 1)
            End If
            If DEFINI.ITILT(K_PLUS + 1) <> 0 Then
                Call CTILT(K_PLUS + 1, AZNew, ANNew, APNew, XLoc,
                           YLoc, ZLoc, BZNew, BNNew, BPNew,
                           XPG_TltUpdate, YPG_TltUpdate, ZPG_TltUpdate)
            End If

            If (K_PLUS = 0) And (System.Math.Abs(DEFINI.Th(0)) < CDbl(100000000)) Then
                RXSY_Old = Ray(K_PLUS + 1, 3) - ZPG_TltUpdate

                'Optical path calculation updated
                OPLA = CDbl((Ray(K_PLUS + 1, 2) - XPG_TltUpdate) ^ 2 _
                    + (Ray(K_PLUS + 1, 1) - YPG_TltUpdate) ^ 2 + (RXSY_Old ^ 2))
                ' The segment length times |Rn(0,IW)|, signed by the axial step and reduced by
                ' sqrt_epd, gives the first optical path for a finite object.
                OPLA = Math.Sqrt(OPLA) * Math.Abs(DEFINI.Rn(K_PLUS, IW)) 'Multiply X Refractive-index
                If RXSY_Old < 0.0# Then OPLA = -OPLA
                Ray(K_PLUS, 6) = OPLA - sqrt_epd
                If DEFINI.Th(0) < 0.0# Then OPLA = -Ray(K_PLUS, 6)
            ElseIf (K_PLUS = 0) And (System.Math.Abs(DEFINI.Th(0)) >= CDbl(100000000)) Then
                RXSY_Old = Ray(K_PLUS + 1, 3) - ZCross
                If CoefYa = 0.0# Then 'Sign plus is correct for Ean
                    ' With CoefYa = 0 only the axial distance to ZCross counts.
                    OPLA = RXSY_Old ^ 2
                Else
                    'Optical path calculation updated
                    OPLA = CDbl((Ray(K_PLUS + 1, 2) - XCross) ^ 2 _
                        + (Ray(K_PLUS + 1, 1) - YCross) ^ 2 + (RXSY_Old ^ 2))
                End If
                OPLA = Math.Sqrt(OPLA) * Math.Abs(DEFINI.Rn(K_PLUS, IW)) 'Multiply X Refractive-index
                If RXSY_Old < 0.0# Then OPLA = -OPLA
                Ray(K_PLUS, 6) = OPLA
                If DEFINI.Th(0) < 0.0# Then OPLA = -OPLA
            Else
                RXSY_Old = Ray(K_PLUS + 1, 3) - ZPG_TltUpdate
                'Optical path calculation updated
                OPLA = CDbl((Ray(K_PLUS + 1, 2) - XPG_TltUpdate) ^ 2 _
                    + (Ray(K_PLUS + 1, 1) - YPG_TltUpdate) ^ 2 + (RXSY_Old ^ 2))
                ' Later segments are negative when Z falls in a positive-index space or rises in a
                ' negative-index space. For the last segment the second rule applies only when
                ' SysMag is positive.
                OPLA = Math.Sqrt(OPLA) * Math.Abs(DEFINI.Rn(K_PLUS, IW)) 'Multiply X Refractive-index
                If K_PLUS < DEFINI.Msurf - 1 Then
                    If RXSY_Old < 0.0# And DEFINI.Rn(K_PLUS, IW) > 0.0# Then OPLA = -OPLA
                    If RXSY_Old > 0.0# And DEFINI.Rn(K_PLUS, IW) < 0.0# Then OPLA = -OPLA
                End If
                If K_PLUS = DEFINI.Msurf - 1 Then
                    If RXSY_Old < 0.0# And DEFINI.Rn(K_PLUS, IW) > 0.0# Then OPLA = -OPLA
                    If SysMag <= 0.0# Then
                        If RXSY_Old > 0.0# And DEFINI.Rn(K_PLUS, IW) < 0.0# Then OPLA = OPLA
                    Else
                        If RXSY_Old > 0.0# And DEFINI.Rn(K_PLUS, IW) < 0.0# Then OPLA = -OPLA
                    End If
                End If
                Ray(K_PLUS, 6) = OPLA
            End If
            ' OPLttl is the running sum of the stored segments.
            OPLttl = OPLttl + Ray(K_PLUS, 6)
        Next
        ' For stop codes 1 and 2 the last stored segment in Ray is zeroed; OPLttl is not changed
        ' here.
        If IERRAY(1) >= 1 And IERRAY(1) <= 2 Then Ray(KEnd, 6) = 0
        Ray(DEFINI.Msurf, 6) = 0.0#
        ' The image row has no outgoing segment, and its column 7 holds the angle of the final
        ' RJSP from the axis.
        Ray(DEFINI.Msurf, 7) = ArcCos(RJSP) * 180.0# / PI
        'The code is added at 2011/1/10 to computer memory( for test)
        If MemoSave = 1 Then
            ' The copy remaps columns: DataMemory 7 and 8 take ANGL and ANGLP from Ray 13 and 14,
            ' and DataMemory 9 takes RH from Ray 8.
            For JTIR = 0 To DEFINI.Msurf
                DEFINI.DataMemory(JTIR, 0) = Ray(JTIR, 0)
                DEFINI.DataMemory(JTIR, 1) = Ray(JTIR, 1)
                DEFINI.DataMemory(JTIR, 2) = Ray(JTIR, 2)
                DEFINI.DataMemory(JTIR, 3) = Ray(JTIR, 3)
                DEFINI.DataMemory(JTIR, 4) = Ray(JTIR, 4)
                DEFINI.DataMemory(JTIR, 5) = Ray(JTIR, 5)
                DEFINI.DataMemory(JTIR, 6) = Ray(JTIR, 6)
                DEFINI.DataMemory(JTIR, 7) = Ray(JTIR, 13)
                DEFINI.DataMemory(JTIR, 8) = Ray(JTIR, 14)
                DEFINI.DataMemory(JTIR, 9) = Ray(JTIR, 8)
                DEFINI.DataMemory(JTIR, 10) = Ray(JTIR, 10)
                DEFINI.DataMemory(JTIR, 11) = Ray(JTIR, 11)
                DEFINI.DataMemory(JTIR, 12) = Ray(JTIR, 12)
            Next
        End If
        ' The total path is stored whether or not MemoSave is set.
        DEFINI.DataMemory(DEFINI.Msurf, 6) = OPLttl 'In case of file is opened, Optical path array is rused
        DEFINI.Th(DEFINI.Msurf - 1) = EPDAD
        Exit Sub

GridErr:
        ' The thickness is restored first so the surface data stay consistent even after an error.
        ' File 9 is closed and the message depends on Language, with error 76 reported as path not
        ' found.
        DEFINI.Th(DEFINI.Msurf - 1) = EPDAD
        FileClose(9)
        If Language = "ENG" Then
            If Err.Number = 76 Then
                MsgBox("File Path not found - (ComAnalysis.TSKEW_forOptim) " & vbCrLf & ErrPath, , DEFINI.AppName)
            Else
                MsgBox("Unexpected Srror--(ComAnalysis.TSKEW_forOptim) ", , DEFINI.AppName)
            End If
        Else
            If Err.Number = 76 Then
                MsgBox("パスが見つかりません。- " & " - (ComAnalysis.TSKEW_forOptim) " & vbCrLf & ErrPath, , DEFINI.AppName)
            Else
                MsgBox("Unexpected Error--(ComAnalysis.TSKEW_forOptim) ", , DEFINI.AppName)
            End If
        End If
    End Sub
End Module
