#Region "Imports"

Imports System
Imports System.Math

#End Region 'Imports


Partial Module NMinterface          'used for NelderMead.EXE (PL Chief calculations) and SPD to PL.exe  (SPD calcualtions)

    Public FanDYtotal As Double
    Public FanDXtotal As Double
    Public itermax As Object
    Public RangeBox As Object
    Public RangeFunct As Object
    Public RangeVar As Object
    Public RangeGrad As Object
    Public RangeOutput As Object
    Public Minimize As Boolean
    Public Box(,) As Object
    Public XscaleNM() As Object
    Public Degree2 As Object
    Public FunType As Object
    Public Degree1 As Object
    Public TraceFlag As Object
    Public VariabXmin() As Object
    Public VariabXmax() As Object

    Public SPDobjYV(5) As Double 'used for SPD analysis
    Public MSPDobj As Short   'used for SPD analysis

    Public SaveSPDchiefY(5) As Double 'used for SPD analysis
    Public SaveSPDchiefX(5) As Double  'used for SPD analysis
    Public SaveSPDchiefL(5) As Double  'used for SPD analysis
    Public SaveSPDchiefK(5) As Double  'used for SPD analysis
    Public SaveSPDchiefM(5) As Double  'used for SPD analysis


    ''' <summary>
    ''' Indexed as (NsaveFlg, wave, ray number), with ray numbers 1-based over successful rays only.
    ''' SaveSPDR, SaveSPDRy and SaveSPDRx keep one result per NsaveFlg.
    ''' </summary>
    Public SaveSPDY(5, 5, 1024) As Double  'used for SPD analysis
    Public SaveSPDX(5, 5, 1024) As Double  'used for SPD analysis
    Public SaveSPDL(5, 5, 1024) As Double  'used for SPD analysis
    Public SaveSPDK(5, 5, 1024) As Double  'used for SPD analysis
    Public SaveSPDM(5, 5, 1024) As Double  'used for SPD analysis

    Public SaveSPDR(5) As Double   'used for SPD analysis
    Public SaveSPDRy(5) As Double   'used for SPD analysis
    Public SaveSPDRx(5) As Double   'used  for SPD analysis

    Public NiSave(5, 5) As Double   'used  for SPD analysis

    Public SPDstepV As Double   'used for SPD analysis

    Public PLChiefErCode1 As Double = 0
    Public PLChiefErSurf1 As Double = 0
    ''' <summary>
    ''' These start at the same 1.0E+15 sentinel used for failed traces.
    ''' </summary>
    Public PLAstY1 As Double = 1.0E+15
    Public PLAstX1 As Double = 1.0E+15
    Public PLAstD1 As Double = 1.0E+15
    Public PLDist1 As Double = 1.0E+15
    Public PLFanLAY1(5) As Double
    Public PLColor1(5) As Double


    'used for NelderMead.EXE (PL Chief calculations) and SPD to PL.exe  (SPD calcualtions) 
    Public Function RayLenCalc(ByRef RayObjY As Double, ByRef RayObjX As Double, ByRef RayRefY As Double, ByRef RayRefX As Double, ByRef jsurf As Short) As Object

        RayLenCalc = 0R   'avvalora una variabile di tipo DOUBLE

        Dim jsurf2 As Short = jsurf

        Dim LErr As Short
        If RayAiming = 1 Then

            Call OptimRayFuncWide("RAYLEN ", RayObjY, RayObjX, RayRefY, RayRefX, LErr)

        Else

            Call OptimRayFunc("RAYLEN ", RayObjY, RayObjX, RayRefY, RayRefX, LErr)

        End If

        If LErr <> 0 Then

            ' The 1.0E+15 sentinel makes a failed trace score as very poor in the optimiser
            ' instead of stopping it.
            RayLenCalc = 1.0E+15


        ElseIf (IERRAY(1) <> 0) And (IERRAY(2) <= jsurf2 + 1) Then

            ' A trace error flagged at or before the surface after jsurf counts as blocked. An
            ' error reported further along still yields a length.
            RayLenCalc = 1.0E+15

        Else
            ' Divides by the magnitude of Rn, so the sign of the result follows DataMemory alone.
            ' A zero Rn gives Infinity or NaN as a Double rather than an error.
            RayLenCalc = DataMemory(jsurf2, 6) / Abs(Rn(jsurf2, 1))

        End If


    End Function


End Module
