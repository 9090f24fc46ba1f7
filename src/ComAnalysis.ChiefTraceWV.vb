' Traces the chief ray for one field point and wavelength, and stores its results in shared module
' state. When an aperture stop is set and the object side is not telecentric, it searches for the
' ray through the stop centre and records direction cosines and rim heights. Otherwise it traces
' the given pupil heights with TSKEW, computes percent distortion and, when OPD calculation is
' requested, the reference-sphere radius. It then finds tangential and sagittal focus shifts by
' retracing two slightly offset neighbour rays. Later code reads the globals it sets, such as
' ChiefRayError, Sphere*, TFS, SFS, yIMG and xIMG.
Imports System.Math

Partial Module ComAnalysis

    ''' <summary>
    ''' The ByRef arguments are copied into locals right away, so the caller's variables are not
    ''' written back through them here.
    ''' </summary>
    Sub ChiefTraceWV(ByRef Y0, ByRef X0, ByRef Z0, ByRef NW, ByRef Y1, ByRef X1, ByRef PrinFlag)
        Dim NWin As Short
        Dim PosNo As Short
        Dim OK As Short
        Dim ChiefError As String
        Dim ALLOWNUM As Short
        Dim ErrorCode, Kr, StopSurface, OPDCalc, WaveNo As Short
        Dim ChiefY0, ChiefX0, ChiefZ0, ChiefY1, ChiefX1 As Double
        Dim ChiefY, ChiefX, StopY, StopX As Double
        Dim RimYU, RimYL, RimXU, RimXL As Double
        Dim PRINY As Double
        Dim ChiefYImg, ChiefXImg, ChiefTanY, ChiefTanX As Double
        Dim TraceY, SphereY, SphereTan As Double
        Dim TanYImg, TanXImg As Double
        Dim tmpTFS, tmpSFS, sumTFS, sumSFS As Double
        Dim iangle As Short
        Dim m As Double = PAIU
        ' These flags are reset on each call so that a failure left by an earlier trace is not
        ' reported again; later steps check RayInterFace to see whether this trace got through.
        ChiefRayError = 0
        RayInterFace = 1
        ErrorCode = 0
        OPDcalFlag = 0
        OPDCalc = PrinFlag
        ChiefY0 = Y0
        ChiefX0 = X0
        ChiefZ0 = Z0
        NWin = NW
        ChiefY1 = Y1
        ChiefX1 = X1
        If IncidentTelecen = 1 Then
            PlaneYeCt = Y0
            PlaneXeCt = X0
        End If
        ' The stop search runs only when a stop surface is set and the incident beam is not
        ' telecentric; in every other case the supplied heights Y1 and X1 are traced directly.
        If ASTOP >= 1 And IncidentTelecen = 0 Then
            '  COMPUTE ENTRANCE PUPIL POSITION
            StopY = ChiefY0
            StopX = 0.0#
            ChiefX = 0.0#
            RAYCENstop(NWin, StopY, StopX, ChiefZ0, RimYU, RimYL, ChiefY1, StopSurface, OPDCalc)

            ' A nonzero StopSurface from RAYCENstop means the search for the stop-centre ray
            ' failed. ChiefRayError 10 tells callers that it did not converge.
            If StopSurface <> 0 Then
                ALLOWNUM = 10

                Kr = 1
                ChiefRayError = 10 ' not converged
                If ChiefErrMessageDispFlag = 1 Then
                Else
                    ' The message is shown only when display is not suppressed and the optimizer
                    ' state is not 3, so an optimization run is not stopped by a dialog.
                    If IoptimState <> 3 And MsgEraceState <> 1 Then
                        If Language = "ENG" Then
                            ChiefError = " Not comverged the iteration process to find the ray incident to the center of STOP surface.(Ctrace1)"
                        Else
                            ChiefError = "絞り面の中心を通る光線を探す逐次近似が収束しませんでした(Ctrace1)"
                        End If
                        MsgBox(ChiefError, MsgBoxStyle.OkOnly, DEFINI.AppName)
                    End If
                End If
            Else

                ChiefY = ChiefY1

                ' Columns 10 to 12 of Ray are read at surface 0 and at Msurf-1 to record the chief
                ' ray's entrance and exit direction values before RAYsagittal traces new rays.
                ChiefEntM = Ray(0, 12)
                ChiefExitL = Ray(Msurf - 1, 10)
                ChiefExitK = Ray(Msurf - 1, 11)
                ChiefExitM = Ray(Msurf - 1, 12)
                Chief1 = ChiefY1
                RimYU1 = RimYU
                RimYL1 = RimYL
                RAYsagittal(NWin, StopY, StopX, ChiefZ0, RimXU, RimXL, ChiefY1, StopSurface, OPDCalc)
                RimXU1 = RimXU
            End If
        Else
            'NOT COMPUTE ENTRANCE,Y1 SHOULD BE THE STREAM HEIGHT
            ChiefY = ChiefY1
            ChiefX = ChiefX1
            TSKEW(NWin, PosNo, ChiefY0, ChiefX0, ChiefZ0, ChiefY, ChiefX, OK, OPDCalc)

            DIST = 0
            ' PRINY is the paraxial chief-ray height at the image, moved along the paraxial slope
            ' by DefocusZ.
            PRINY = PCY(Msurf) + DefocusZ * PUCY(Msurf - 1)
            ' Distortion is skipped on axis because the ideal height would be zero. Example:
            ' PRINY*Y0/PCY(0)=10 and traced height 10.2 give DIST=2.
            If Y0 <> 0.0# Then
                DIST = (Ray(Msurf, 1) - PRINY * Y0 / PCY(0)) / (PRINY * Y0 / PCY(0)) * 100.0#
            End If

            If RayInterFace = 1 Then
                If OPDCalc Then
                    WaveNo = 0
                    ChiefYImg = Ray(Msurf, 1)
                    ChiefXImg = Ray(Msurf, 2)
                    ChiefTanY = Tan(Ray(Msurf, 4) * m / 180.0#)
                    ChiefTanX = Tan(Ray(Msurf, 5) * m / 180.0#)

                    ' When tempRayInterFace is 11 or 12, the reference-sphere values from before
                    ' are kept unchanged.
                    If tempRayInterFace = 11 Then
                    ElseIf tempRayInterFace = 12 Then
                    Else
                        SphereEX = 0.0#
                        SphereLX = 0.0#
                        SphereFX = 0.0#
                        ' Mode 0 measures the sphere radius from the exit pupil. A radius within
                        ' 1e-5 of zero becomes 1e8, so it is handled as a flat reference.
                        If IRefSphereImgPos = 0 Then
                            If ChiefY0 = 0.0# Then
                                SphereEX = Th(Msurf - 1) - ExtPupil
                                If SphereEX >= 0.0# And Abs(SphereEX) < 0.00001 Then SphereEX = 100000000.0#
                                If SphereEX < 0.0# And Abs(SphereEX) < 0.00001 Then SphereEX = 100000000.0#
                            Else
                                OK = 0
                                OPDcalFlag = 0
                                TFSSFS = 0
                                If ChiefY0 = 0.0# Then TraceY = 0.0# Else TraceY = ChiefY0
                                TSKEW(NWin, PosNo, TraceY, ChiefX0, ChiefZ0, ChiefY, ChiefX, OK, OPDCalc)
                                SphereY = Ray(Msurf, 1)
                                SphereTan = Tan(Ray(Msurf, 4) * m / 180.0#)
                                If SphereTan = 0.0# Then
                                    SphereEX = 100000000.0#
                                Else
                                    ' The radius runs along the chief ray from where it crosses
                                    ' the axis to the image point. Example: y=2 and tan=0.1 give
                                    ' 20, then sqrt(400+4)≈20.1. The sign of y/tan is kept.
                                    SphereEX = SphereY / SphereTan
                                    If SphereEX > 0.0# Then
                                        SphereEX = Sqrt(SphereEX ^ 2 + SphereY ^ 2)
                                    Else
                                        SphereEX = -Sqrt(SphereEX ^ 2 + SphereY ^ 2)
                                    End If
                                    If Abs(SphereEX) < 0.00001 Then SphereEX = 100000000.0#
                                    If SphereEX >= 100000000.0# Then SphereEX = 100000000.0#
                                    If SphereEX <= -100000000.0# Then SphereEX = -100000000.0#
                                End If
                            End If
                        ElseIf IRefSphereImgPos = 1 Then
                            ' Mode 1 takes its radius from DataMemory column 6, with a sign set by
                            ' the image-side thickness. Off axis, the image height is added in
                            ' quadrature.
                            If ChiefY0 = 0.0# Then
                                SphereLX = DataMemory(Msurf - 1, 6)
                                If Th(Msurf - 1) < 0 Then SphereLX = -SphereLX
                            Else
                                SphereY = ChiefYImg
                                SphereLX = DataMemory(Msurf - 1, 6)
                                If Th(Msurf - 1) - DataMemory(Msurf - 1, 3) < 0 Then SphereLX = -SphereLX
                                If SphereLX > 0.0# Then
                                    SphereLX = Sqrt(SphereLX ^ 2 + SphereY ^ 2)
                                Else
                                    SphereLX = -Sqrt(SphereLX ^ 2 + SphereY ^ 2)
                                End If
                            End If
                            If SphereLX >= 100000000.0# Then SphereLX = 100000000.0#
                            If SphereLX <= -100000000.0# Then SphereLX = -100000000.0#
                        Else
                            ' In this mode the sphere is always set to ±1e8, which acts as a
                            ' plane. Only the sign depends on the geometry.
                            If ChiefY0 = 0.0# Then
                                SphereFX = Th(Msurf - 1) - ExtPupil
                                If Abs(SphereFX) < 0.00001 Then SphereFX = 100000000.0#
                                If SphereFX > 0.0# Then SphereFX = 100000000.0#
                                If SphereFX < 0.0# Then SphereFX = -100000000.0#
                            Else
                                SphereFX = Th(Msurf - 1) - DataMemory(Msurf - 1, 3)
                                If SphereFX >= 0.0# Then SphereFX = 100000000.0#
                                If SphereFX < 0.0# Then SphereFX = -100000000.0#
                            End If
                        End If
                    End If

                    OK = 0
                    OPDcalFlag = 0
                    TFSSFS = 0
                    ' A ray offset by 1e-6 in pupil Y is traced. TFS is where it meets the chief
                    ' ray, -Δy/Δtan, and it stays 0 when the two slopes are equal.
                    TSKEW(NWin, PosNo, ChiefY0, ChiefX0, ChiefZ0, ChiefY + 0.000001, ChiefX, OK, OPDCalc)
                    yIMG = Ray(Msurf, 1)
                    TanYImg = Tan(Ray(Msurf, 4) * m / 180.0#)
                    TFS = 0
                    If TanYImg <> ChiefTanY Then
                        TFS = -(yIMG - ChiefYImg) / (TanYImg - ChiefTanY)
                    End If
                    ' The same finite difference is taken in pupil X to give SFS.
                    TSKEW(NWin, PosNo, ChiefY0, ChiefX0, ChiefZ0, ChiefY, ChiefX + 0.000001, OK, OPDCalc)
                    xIMG = Ray(Msurf, 2)
                    TanXImg = Tan(Ray(Msurf, 5) * m / 180.0#)
                    SFS = 0
                    If TanXImg <> ChiefTanX Then
                        SFS = -(xIMG - ChiefXImg) / (TanXImg - ChiefTanX)
                    End If
                    ' The globals are restored to the chief ray's image point, because the two
                    ' probe traces overwrote them. TFSSFS=1 marks both shifts as valid.
                    yIMG = ChiefYImg
                    xIMG = ChiefXImg
                    TFSSFS = 1

                    If EvalMode = 1 Then

                        tmpTFS = 0.0#
                        ' The shift is turned into -1000 divided by the shift. Shifts under 0.01
                        ' in size give 0 instead of a very large value. Example: TFS=0.5 gives
                        ' -2000, which is then negated to 2000.
                        If Abs(TFS) >= 0.01 Then tmpTFS = -1000 / TFS
                        tmpSFS = 0.0#
                        If Abs(SFS) >= 0.01 Then tmpSFS = -1000 / SFS
                        tmpTFS = -tmpTFS
                        tmpSFS = -tmpSFS

                        ' For each further wavelength, the new reciprocal is added to the negated
                        ' baseline, giving its change from the first value. If the shift is below
                        ' the threshold, the previous sum is kept.
                        For iangle = 2 To Nwave
                            OK = 0
                            PRAYT(NWin, WaveNo, PosNo, ChiefY0, ChiefX0, ChiefZ0, ChiefY, ChiefX, OK)

                            If Abs(TFS) >= 0.01 Then sumTFS = -1000 / TFS + tmpTFS
                            If Abs(SFS) >= 0.01 Then sumSFS = -1000 / SFS + tmpSFS

                        Next

                    End If
                End If
            End If
        End If

    End Sub


End Module
