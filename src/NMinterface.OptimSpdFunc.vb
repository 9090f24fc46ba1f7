' Computes a spot-diagram merit value for one object point, for use by a simplex optimizer. It
' saves the object and reference coordinates in DEFINI, traces the chief ray for the requested
' point, and optionally stores chief-ray data. It then picks a vignetting-set index and hands off
' to OptimSPDwide or OptimSPDNM2 for the spot measurement. Failures return 1.0E+15 with iErrFlag
' set to 1.
Option Strict Off
Option Explicit On

Partial Module NMinterface


    Function OptimSPDFunc2(ByRef NsaveFlg, ByRef RayObjY, ByRef RayObjX, ByRef iOptWave, ByRef iErrFlag) As Object
        'POINT SPOT DIAGRAM OPTIMIZATION FUNCTION
        'NEAUTRA-MEAD SIMPLEX OPTIMIZATION SUBROUTINE  
        'NsaveFlg  0: OPERATE OPTIMIZATION SPD
        '          !=0: OPERATE OPTIMIZATION SPD & SAVE THE CHIEF RAY VALUES TO SaveSPDchief( )

        Dim Yaoe, Xaoe As Double
        Dim TempRayObjY, TempRayObjX, TempRayObjZ As Double
        Dim TempRayRefY, TempRayRefX As Double
        Dim Yp, Xp, Lp, Kp As Double
        Dim Mp, Rmon, ic, itemp, Istop, iwave, iter, ikr, ir As Short
        Dim Ncase, Jcase As Short
        Dim Nsurf, j As Short
        Dim Xstep, Ystep As Double
        Dim Dy, Dx, Da, Db As Double
        Dim loopflg, ihide, IRitem As Short
        Dim PI As Double
        Dim Ncall As Short
        Dim M, LL, Kk, Mmm As Double
        Dim Ir1ang, Ir2ang As Double
        Dim Ir3ang, Ir4ang As Double

        ' Snapshot of DEFINI coordinates, which are overwritten below and put back on the normal
        ' exit, the chief-ray failure exit and the error handler.
        TempRayObjY = DEFINI.RayObjYV
        TempRayObjX = DEFINI.RayObjXV
        TempRayObjZ = DEFINI.RayObjZV
        TempRayRefY = DEFINI.RayRefYV
        TempRayRefX = DEFINI.RayRefXV

        iErrFlag = 0

        On Error GoTo FunctionError ' Set up the error handling label

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        iErrFlag = 0 '                     this is a function and value is set below if error

        DEFINI.RayObjYV = CDbl(RayObjY)
        DEFINI.RayObjXV = CDbl(RayObjX)
        RayObjYtemp = DEFINI.RayObjYV
        RayObjXtemp = DEFINI.RayObjXV

        ' DefocusZ is cleared unless SPDcallFlag is 1, and SPDcallFlag 2 also forces NpupilSPD to
        ' 16.
        If SPDcallFlag <> 1 Then DefocusZ = 0.0#
        If SPDcallFlag = 2 Then NpupilSPD = 16

        Yp = DEFINI.RayObjYV * SCY0 : Xp = 0.0# : Lp = 0.0#
 

        RayInterFace = 1
        DEFINI.Nstop = ASTOP
        Mp = 1 : ICENT = 1 : Istop = 0
        If ASTOP >= 1 Then Istop = 1
        Rmon = 1 : Dy = 0.0# : Dx = 0.0#
        ' Chief-ray error messages are shown only when SPDcallFlag is 0, and the flag is reset
        ' right after the trace.
        If SPDcallFlag = 0 Then ChiefErrMessageDispFlag = 1
        ChiefTrace_forOptimRay(RayObjY, iErrFlag, Yp, Xp, Lp, Mp, Dy, Dx, Rmon)

        If SPDcallFlag = 0 Then ChiefErrMessageDispFlag = 0
        ' A failed chief trace returns the large value 1.0E+15 so the optimizer sees this point as
        ' very poor.
        If ChiefRayError <> 0 Then
            RayInterFace = IRitem
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            iErrFlag = 1
            OptimSPDFunc2 = 1.0E+15
            DEFINI.RayObjYV = TempRayObjY
            DEFINI.RayObjXV = TempRayObjX
            DEFINI.RayObjZV = TempRayObjZ
            DEFINI.RayRefYV = TempRayRefY
            DEFINI.RayRefXV = TempRayRefX
            Exit Function
        End If

        ' With nonzero DefocusZ, ChiefMemory is not refreshed and keeps the values from the last
        ' trace made at zero defocus.
        If DefocusZ <> 0.0# Then GoTo L8000

        '      SAVE CHIEF RAY DATA
        For ic = 0 To 12
            ChiefMemory(ic) = Ray(DEFINI.Msurf, ic)
        Next ic
L8000:

        '            SAVE THE CHIEF RAY DATA TO SaveSPDchief( )
        If NsaveFlg <> 0 Then
            ' NsaveFlg is both the switch and the slot index; ChiefMemory elements 1, 2, 10, 11
            ' and 12 are stored.
            SaveSPDchiefY(NsaveFlg) = ChiefMemory(1)
            SaveSPDchiefX(NsaveFlg) = ChiefMemory(2)
            SaveSPDchiefL(NsaveFlg) = ChiefMemory(10)
            SaveSPDchiefK(NsaveFlg) = ChiefMemory(11)
            SaveSPDchiefM(NsaveFlg) = ChiefMemory(12)
        End If

        If RayAiming = 1 Then GoTo Aim2700

        ' The aplanatic reference runs only when RayAiming is not 1, AplanaticAiming is 1 and
        ' ObjNA is above 0.1.
        If AplanaticAiming <> 1 Then GoTo Aim2700
        If ObjNA <= 0.1 Then GoTo Aim2700
        AplanaticRef(Yp, Xp, Lp, YcosUp, YcosLo, XcosUp, XcosLo, YcosCen, XcosCen, Ycos0X)

Aim2700:
        RayInterFace = 0
        INDEXofVIGSET = 0
        ' The search runs when SPDcallFlag is 0 or VigEval is 1. It needs an exact match of
        ' RayObjY in VigObjV(1..5), so a zero object height leaves INDEXofVIGSET at 0.
        If SPDcallFlag <> 0 And VigEval <> 1 Then GoTo Aim1400
        For itemp = 1 To 5
            If RayObjY <> 0.0# And VigObjV(itemp) = RayObjY Then
                INDEXofVIGSET = itemp
                GoTo Aim1400
            End If
        Next itemp
Aim1400:

        'CREATE SPD AND MEASURE THE SPD SPOT SIZE
        If RayAiming = 1 Then
            ' Only Yaoe from the spot routine becomes the return value.
            OptimSPDwide(NsaveFlg, Yp, Xp, Lp, Yaoe, Xaoe, Da, iOptWave, ihide)
        Else
            OptimSPDNM2(NsaveFlg, Yp, Xp, Lp, Yaoe, Xaoe, Da, iOptWave, ihide)
        End If


        ' A nonzero ihide from the spot routine is treated as a failure and gives the 1.0E+15
        ' penalty.
        If ihide <> 0 Then GoTo Aim4200
        GoTo Aim4300
Aim4200:
        iErrFlag = 1
        OptimSPDFunc2 = 1.0E+15 : GoTo OptimSPDend
Aim4300:
        OptimSPDFunc2 = Yaoe
OptimSPDend:
        DEFINI.RayObjYV = TempRayObjY
        DEFINI.RayObjXV = TempRayObjX
        DEFINI.RayObjZV = TempRayObjZ
        DEFINI.RayRefYV = TempRayRefY
        DEFINI.RayRefXV = TempRayRefX

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Function

' Any runtime error after the On Error line comes here and ends with the same penalty and restore
' as the other failure paths.
FunctionError:
        OptimSPDFunc2 = 1.0E+15
        DEFINI.RayObjYV = TempRayObjY
        DEFINI.RayObjXV = TempRayObjX
        DEFINI.RayObjZV = TempRayObjZ
        DEFINI.RayRefYV = TempRayRefY
        DEFINI.RayRefXV = TempRayRefX
        iErrFlag = 1
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Function

End Module
