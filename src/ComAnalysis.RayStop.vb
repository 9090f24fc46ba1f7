Option Strict Off
Option Explicit On

Imports System.Math

Partial Module ComAnalysis

    ' Ray aiming at the stop (RayAiming = 1). All three take the stop point (Ystp, Xstp) in lens
    ' units on the stop surface, Clap(ASTOP) being its rim, and rely on the rim and chief data that
    ' ChiefTrace or ChiefTraceWV left for the same object point and wavelength (Chief1, RimYU1,
    ' RimYL1, RimXU1, RimYUstp, RimYLstp, RimXUstp and the Plane*e points). A point outside the
    ' stop (RayStopEP: outside Clap(ASTOP) only), or outside the rays that reach it, is refused
    ' with IERRAY = 11, 1 as in RayStopYtoX.

    ' RayStop
    ' Finds the ray from the object point (FY, FX, FZ) that passes the stop at (Ystp, Xstp) and
    ' leaves its points on the surface-1 vertex plane (PlaneY1, PlaneX1) and on the entrance-pupil
    ' plane (PlaneYe, PlaneXe). The callers hand PlaneYe - PlaneYeCt and PlaneXe - PlaneXeCt to
    ' TSKEW. IRTN is 0 when found and -1 when refused, or when the search fails (IERRAY = 13, 1).
    Public Sub RayStop(ByRef IW As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, ByRef Ystp As Double, ByRef Xstp As Double, ByRef IRTN As Object, ByRef PrinFlag As Object)

        Dim Y1, X1, Ey, Ex, H, A11, A12, A21, A22, Det, hiz As Double
        Dim K, KK, ICENT, SagFlag As Short
        Dim CLAPEND As Double = Clap(ASTOP)

        ' RayStopYtoX solves Y with X held at 0, then X with that Y. The result is exact on the
        ' two axes of the stop; elsewhere the X search moves the ray in Y, and its rim shortcuts
        ' accept points up to 0.001 away, so what is left is removed below by Newton steps on the
        ' surface-1 point, the derivatives taken by finite differences. Its rim checks refuse
        ' points off axis that lie inside the stop (the sagittal rim ray falls short of its edge),
        ' so a point it refuses inside Clap(ASTOP) is found by the Newton steps from the chief ray.
        RayStopYtoX(IW, FY, FX, FZ, Ystp, Xstp, IRTN, PrinFlag)
        If IRTN <> 0 And Sqrt(Ystp ^ 2 + Xstp ^ 2) > CLAPEND Then Exit Sub
        KK = 0
        If IRTN <> 0 Then
            IRTN = 0
            TSKEWstop(IW, KK, FY, FX, FZ, Chief1, 0.0#, ICENT, CLAPEND, PrinFlag)
        End If

        ' Ray still holds the ray traced last; row 1 is its surface-1 point.
        Y1 = Ray(1, 1)
        X1 = Ray(1, 2)
        H = Clap(1) * 0.00001
        For K = 0 To NCENT
            ' Ray(ASTOP) is valid when the trace got past the stop.
            If IERRAY(1) <> 0 And IERRAY(2) <= ASTOP Then Exit For
            Ey = Ray(ASTOP, 1) - Ystp
            Ex = Ray(ASTOP, 2) - Xstp
            If Abs(Ey) < CENEPS And Abs(Ex) < CENEPS Then
                If K = 0 Then Exit Sub
                GoTo Found
            End If
            TSKEWstop(IW, KK, FY, FX, FZ, Y1 + H, X1, ICENT, CLAPEND, PrinFlag)
            A11 = (Ray(ASTOP, 1) - Ystp - Ey) / H
            A21 = (Ray(ASTOP, 2) - Xstp - Ex) / H
            TSKEWstop(IW, KK, FY, FX, FZ, Y1, X1 + H, ICENT, CLAPEND, PrinFlag)
            A12 = (Ray(ASTOP, 1) - Ystp - Ey) / H
            A22 = (Ray(ASTOP, 2) - Xstp - Ex) / H
            Det = A11 * A22 - A12 * A21
            Y1 = Y1 - (A22 * Ey - A12 * Ex) / Det
            X1 = X1 - (A11 * Ex - A21 * Ey) / Det
            TSKEWstop(IW, KK, FY, FX, FZ, Y1, X1, ICENT, CLAPEND, PrinFlag)
        Next K

        IRTN = -1
        IERRAY(1) = 13
        IERRAY(2) = 1
        Exit Sub

Found:
        ' The same projections as in RayStopYtoX, for the refined point.
        SAGZ(1, Y1, X1, hiz, SagFlag)
        PlaneY1 = (((Y1 - FY) * Th(0)) / (Th(0) + hiz)) + FY
        PlaneX1 = (((X1 - FX) * Th(0)) / (Th(0) + hiz)) + FX
        PlaneZ1 = 0
        If Abs(Th(0)) < 10 ^ 8 Then
            PlaneYe = (((Y1 - FY) * (Th(0) + EntPupil)) / (Th(0) + hiz)) + FY
            PlaneXe = (((X1 - FX) * (Th(0) + EntPupil)) / (Th(0) + hiz)) + FX
        Else
            pai = PAIU
            CoefYa = RayObjYtemp * Tan(pai * FANG / 180)
            CoefYb = -Y1 - CoefYa * hiz
            PlaneYe = CoefYa * (EntPupil - hiz) + Y1
            CoefXa = RayObjXtemp * Tan(pai * FANG / 180)
            CoefXb = -X1 - CoefXa * hiz
            PlaneXe = CoefXa * (EntPupil - hiz) + X1
        End If
        PlaneZe = 0

    End Sub

    ' RayStopEasy
    ' Gives without tracing the entrance-pupil point (Yep, Xep), relative to PlaneYeCt and
    ' PlaneXeCt, of the ray through the stop point (Ystp, Xstp): scaled between the chief ray and
    ' the upper, lower and sagittal rim rays, so those rays are met exactly and the points between
    ' them approximately. Ierr is 0, or -1 when refused.
    Public Sub RayStopEasy(ByRef Ystp As Double, ByRef Xstp As Double, ByRef Yep As Double, ByRef Xep As Double, ByRef Ierr As Object)

        Dim Sy, Sx As Double

        Ierr = 0
        IERRAY(1) = 0
        IERRAY(2) = 0
        If RayStopOut(Ystp, Xstp) Then
            Ierr = -1
            Exit Sub
        End If

        ' Points past a rim ray by less than 0.001 take that rim ray, as the shortcuts of
        ' RayStopYtoX do, so that no ray is aimed outside the stop by rounding.
        If Ystp >= 0 Then
            Sy = Min(Ystp / RimYUstp, 1)
            Yep = (PlaneYeUp - PlaneYeCt) * Sy
        Else
            Sy = Min(Ystp / RimYLstp, 1)
            Yep = (PlaneYeLo - PlaneYeCt) * Sy
        End If
        Sx = Max(Min(Xstp / RimXUstp, 1), -1)
        ' The sagittal rim ray leaves the chief ray's plane in Y by the same amount on both sides.
        Yep = Yep + (PlaneYeRm - PlaneYeCt) * Sx * Sx
        Xep = (PlaneXeRm - PlaneXeCt) * Sx

    End Sub

    ' RayStopEP
    ' Aiming at the entrance pupil: the stop point is scaled to the entrance-pupil plane by the
    ' real pupil radius that the axial rim ray gave (SAYwide), around the chief ray's point, with
    ' no field-dependent shape. Yep and Xep are relative to PlaneYeCt and PlaneXeCt. Ierr is 0,
    ' or -1 for a point outside Clap(ASTOP).
    Public Sub RayStopEP(ByRef Ystp As Double, ByRef Xstp As Double, ByRef Yep As Double, ByRef Xep As Double, ByRef Ierr As Object)

        Ierr = 0
        IERRAY(1) = 0
        IERRAY(2) = 0
        If Sqrt(Ystp ^ 2 + Xstp ^ 2) > Clap(ASTOP) Then
            Ierr = -1
            IERRAY(1) = 11
            IERRAY(2) = 1
            Exit Sub
        End If
        Yep = SAYwide * Ystp / Clap(ASTOP)
        Xep = SAYwide * Xstp / Clap(ASTOP)

    End Sub

    ' True, with IERRAY = 11, 1, for a stop point outside Clap(ASTOP) or beyond the rim rays by
    ' 0.001 or more (the tolerance of the rim shortcuts in RayStopYtoX).
    Private Function RayStopOut(ByVal Ystp As Double, ByVal Xstp As Double) As Boolean
        If Sqrt(Ystp ^ 2 + Xstp ^ 2) > Clap(ASTOP) Or Ystp - RimYUstp >= 0.001 Or RimYLstp - Ystp >= 0.001 _
            Or Abs(Xstp) - RimXUstp >= 0.001 Then
            IERRAY(1) = 11
            IERRAY(2) = 1
            Return True
        End If
        Return False
    End Function

End Module
