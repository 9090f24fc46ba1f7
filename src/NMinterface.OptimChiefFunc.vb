' Traces the chief ray for one object height at every wavelength from 1 to Nwave, and fills the
' PL*1 globals with the results. When TypeW starts with "SYSAC" and the object is on axis, it also
' traces a sagittal ray. At the first wavelength it converts the height and asks IfoundOptimObj
' for a storage slot. If that slot's IsetFlag is 1, it copies the stored values and skips all
' tracing. Otherwise it traces the chief ray, writes TFS, SFS, DIST and Ray(Msurf,0..12) into the
' OptimizeCom tables, then traces each wavelength to compare against the first. RayInterFace is
' saved on entry and restored at LABEL.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Partial Module NMinterface

    '--------------------------------------------------------------------------------
    '機能：最適化計算　それぞれの像高主光線計算結果を格納する
    '    iErrFlag：返り値０－＞正常終了、1->実行中エラー
    '--------------------------------------------------------------------------------
    Private Sub OptimChiefFunc(ByRef TypeW As String, ByRef RayObjY As Object, ByRef RayObjX As Object, ByRef iErrFlag As Object)
        '--------------------------------------------------------------------------------
        '        最適化用の主光線追跡関数
        '引数 RayObjY,RayObjX : 物体座標
        '             iErrFLAG =0 Normal 1:追跡エラー
        '        ローカル変数
        '           Nsheet:追跡すべき屈折面の指定
        '   RxW,RyW,RzW :追跡開始面での座標
        '           nobtainedchieftable:格納テーブルの番号
        'PLChiefErCode1,PLChiefErSurf1,PLAstY1,PLAstX1,PLAstD1,PLDist1,PLColor1()、PLFanLAY1()
        '--------------------------------------------------------------------------------
        ''07.6.18
        Dim RyW As Double
        Dim RxW As Double
        Dim RzW As Double
        Dim ST_FAN As Double
        Dim SR_FAN As Double
        Dim FANH As Double
        Dim FANP As Double
        Dim Iz As Short
        Dim Nsheet As Short
        Dim RHF As Short
        Dim CHIEFy As Double
        Dim PLEntZ As Double
        Dim Zd As Double
        Dim ChiefYM As Double
        Dim ChiefYSA As Double
        Dim CHIEF_POS_IMAGE_Tan As Double
        Dim RAY_POS_IMAGE_Tan As Double
        Dim I As Short
        Dim j As Short
        Dim k As Short
        Dim nobtainedchieftable As Short

        '--------------------------------------------------------------------------------------
        ' iErrFlag immediately check!
        iErrFlag = 0

        ' ------  position check 22.12.10
        Dim tmp3 As String = Mid(TypeW, 1, 3)
        Dim tmp5 As String = Mid(TypeW, 1, 5)

        '--- ray interface
        tempRayInterFace = RayInterFace

        ' Every output starts at the 1.0E+15 sentinel. The error exits below leave these values in
        ' place, and a failed wavelength is set back to it.
        PLChiefErCode1 = 0
        PLChiefErSurf1 = 0
        PLAstY1 = 1.0E+15
        PLAstX1 = 1.0E+15
        PLAstD1 = 1.0E+15
        PLDist1 = 1.0E+15
        For I = 1 To Nwave
            PLFanLAY1(I) = 1.0E+15
            PLColor1(I) = 1.0E+15
        Next I
        nobtainedchieftable = 0

        '-----------------------------------------
        ' 主光線追跡 
        For I = 1 To Nwave
            '---------------------------------
            ' 最初の波長ならば主光線追跡をする
            If I = 1 Then
                ' 視野角データに変換 
                CHIEFy = RayObjY
                ' With RayAiming 1 and |Th(0)| at least 1e8, RayObjY is read as a fraction of
                ' FANG. For example, FANG=20 and RayObjY=0.5 give Zd=10 degrees, and CHIEFy
                ' becomes tan10/tan20 ≈ 0.4845.
                If RayAiming = 1 And Math.Abs(Th(0)) >= 100000000.0# Then
                    ' 20070621 73行目
                    Zd = FANG * CHIEFy
                    ' The tangent has no value at 90 degrees, so the routine leaves before
                    ' tracing, with iErrFlag set to 1 and every output still at 1.0E+15.
                    If Math.Abs(Zd) >= 90 Then
                        ' エラー表示  
                        If Language = "ENG" Then
                            MsgBox("Field Angle must be less than 90Deg.", , AppName)
                        Else
                            MsgBox("90度以上の角度が指定されました", , AppName)
                        End If
                        iErrFlag = 1
                        Exit Sub
                    End If
                    Zd = System.Math.Tan(Zd * 3.14159265358979 / 180) / System.Math.Tan(FANG * 3.14159265358979 / 180)
                    CHIEFy = Zd
                End If

                '06.02.04
                '   Real hight data to Global var. 
                ComAnalysis.RayObjYtemp = CHIEFy
                ComAnalysis.RayObjXtemp = 0
                '  設定された像高主光線の初期値設定 
                RxW = CHIEFy * SCY0
                RyW = 0
                RzW = 0
                ' 06.1.28
                DefocusZ = 0
                PLEntZ = DefocusZ

                RayInterFace = 1
                PLChiefErCode1 = 0
                PLChiefErSurf1 = 0
                Nstop = ASTOP
                ' Where is the Stop?
                ICENT = 1
                ' CHIEF RAYのNsheetを初期化
                Nsheet = 0
                ' 0=ONAXIS, EVALUATE LSHIFT ONLY ONCE
                Iz = 1
                '  Aiming initial STATUS
                FANH = 0
                FANP = 0

                ' Objectの位置を抽出する 
                nobtainedchieftable = IfoundOptimObj(RayObjY)

                '  ======  格納済みのテーブルから取り出す
                If nobtainedchieftable <> 0 And IsetFlag(nobtainedchieftable) = 1 Then
                    PLChiefErCode1 = IERtable(nobtainedchieftable)
                    PLChiefErSurf1 = IERStable(nobtainedchieftable)
                    If PLChiefErCode1 <> 0 Then
                        iErrFlag = 1
                    Else
                        ' The stored TFS, SFS, DIST and color values are restored only when TypeW
                        ' starts with "CH_". Sagittal values are restored only for "SYSAC" on
                        ' axis. ChiefMemory is restored whenever the stored code is zero.
                        If tmp3 = "CH_" Then
                            PLAstY1 = OptimizeCom.PLAstYTable(nobtainedchieftable)
                            PLAstX1 = OptimizeCom.PLAstXTable(nobtainedchieftable)
                            PLAstD1 = OptimizeCom.PLAstDTable(nobtainedchieftable)
                            PLDist1 = OptimizeCom.PLDistTable(nobtainedchieftable)
                            For j = 1 To Nwave
                                PLColor1(j) = OptimizeCom.PLcolorTable(j, nobtainedchieftable)
                            Next j
                        End If
                        If tmp5 = "SYSAC" And RayObjY = 0# Then
                            For j = 1 To Nwave
                                PLFanLAY1(j) = OptimizeCom.SAcolorTable(j, nobtainedchieftable)
                            Next j
                        End If
                        For k = 0 To 12
                            ChiefMemory(k) = OptimizeCom.ChiefMemoryTable(nobtainedchieftable, k)
                        Next k
                    End If
                    GoTo LABEL
                End If

                '  ======  optimize.config according to fullchief 
                If nobtainedchieftable = 0 Or IsetFlag(nobtainedchieftable) = 0 Then
                    ' The first full chief trace uses Iz=1 and zero aiming offsets. Its
                    ' Ray(Msurf,k) values become the reference for later wavelengths.
                    Call ChiefTrace_forOptimChief(RxW, RyW, RzW, I, FANH, FANP, Iz)
                End If

                ' IERRAY(1) zero means the trace succeeded. TFS, SFS, their difference and DIST
                ' become the outputs, and they are stored together with all thirteen Ray(Msurf,k)
                ' entries.
                If IERRAY(1) = 0 Then
                    PLAstY1 = TFS
                    PLAstX1 = SFS
                    PLAstD1 = (TFS - SFS)
                    PLDist1 = DIST

                    OptimizeCom.PLAstYTable(nobtainedchieftable) = PLAstY1
                    OptimizeCom.PLAstXTable(nobtainedchieftable) = PLAstX1
                    OptimizeCom.PLAstDTable(nobtainedchieftable) = PLAstD1
                    OptimizeCom.PLDistTable(nobtainedchieftable) = PLDist1

                    For k = 0 To 12
                        ChiefMemory(k) = Ray(Msurf, k)
                        OptimizeCom.ChiefMemoryTable(nobtainedchieftable, k) = ChiefMemory(k)
                    Next k
                Else ' IERRAY(1) <> 0 
                    ' A failed trace jumps past the IsetFlag assignment, so the slot stays
                    ' unfilled and the next call for this height traces again.
                    iErrFlag = 1
                    GoTo LABEL
                End If
                '-----------------------------------------------------------------------------------------------------------------------------
            End If
            ' Every wavelength, the first included, is traced again with RayInterFace 0 and Iz 0.
            RayInterFace = 0
            Nstop = ASTOP
            ' CHIEF RAYのNsheetを初期化
            Nsheet = 0
            RHF = 1
            Iz = 0

            ' With ray aiming, the start point stays fixed and both aiming offsets are passed as
            ' zero. MsgEraceState is 1 only while that call runs. Without aiming, TSKEW_forOptim
            ' runs with both fan offsets at zero.
            If RayAiming = 1 Then
                ''06.7.6
                SR_FAN = 0
                ST_FAN = 0
                MsgEraceState = 1
                ' 発出点固定 
                Call ChiefTrace_forOptimChief(RxW, RyW, RzW, I, 0#, 0#, Iz)
                MsgEraceState = 0
            Else
                SR_FAN = 0 * SAY0
                ST_FAN = 0 * SAY0
                Call TSKEW_forOptim(I, Nsheet, RxW, RyW, RzW, SR_FAN, ST_FAN, RHF, Iz)
            End If

            ' color
            If nobtainedchieftable <> 0 And IsetFlag(nobtainedchieftable) <> 0 Then
                PLColor1(I) = OptimizeCom.PLcolorTable(I, nobtainedchieftable)
            ElseIf IERRAY(1) = 0 Then
                If I = 1 Then
                    PLColor1(I) = ChiefMemory(1)
                Else
                    PLColor1(I) = DataMemory(Msurf, 1) - ChiefMemory(1)
                End If
            Else
                PLColor1(I) = 1.0E+15
            End If

            ' The color is written to the table for every wavelength, including sentinel values.
            OptimizeCom.PLcolorTable(I, nobtainedchieftable) = PLColor1(I)

            ' ------ sagittal optim  3.30
            If tmp5 = "SYSAC" And RayObjY = 0# Then

                ' get saggittal 2007.3.25
                SR_FAN = 0.000001
                ST_FAN = 0
                Nsheet = 0
                Call TSKEW_forOptim(I, Nsheet, RxW, RyW, RzW, SR_FAN, ST_FAN, RHF, Iz)

                If nobtainedchieftable <> 0 And IsetFlag(nobtainedchieftable) <> 0 Then
                    PLFanLAY1(I) = OptimizeCom.SAcolorTable(I, nobtainedchieftable)
                ElseIf IERRAY(1) = 0 Then

                    PLFanYErCode(I, 11) = IERRAY(1)
                    PLFanYErSurf(I, 11) = IERRAY(2)
                    ChiefYM = ChiefMemory(1)
                    ChiefYSA = Ray(Msurf, 1)
                    ' Ray(Msurf,4) and ChiefMemory(4) are treated as angles in degrees. The result
                    ' is the negated height difference divided by the tangent difference. For
                    ' example, heights 0 and 0.002 with tangents 0 and 0.001 give -2. Equal
                    ' tangents leave the value at 0 instead of dividing by zero.
                    CHIEF_POS_IMAGE_Tan = System.Math.Tan(ChiefMemory(4) * Pi() / 180)
                    RAY_POS_IMAGE_Tan = System.Math.Tan(Ray(Msurf, 4) * Pi() / 180)

                    PLFanLAY1(I) = 0
                    If (RAY_POS_IMAGE_Tan <> CHIEF_POS_IMAGE_Tan) Then
                        PLFanLAY1(I) = -(ChiefYSA - ChiefYM) / (RAY_POS_IMAGE_Tan - CHIEF_POS_IMAGE_Tan)
                    End If
                Else
                    PLFanLAY1(I) = 1.0E+15
                End If

                OptimizeCom.SAcolorTable(I, nobtainedchieftable) = PLFanLAY1(I)

            End If
            ' I-LPP loop end
        Next I
        ' The slot is marked complete only after the loop finishes every wavelength. Both jumps to
        ' LABEL bypass this line.
        OptimizeCom.IsetFlag(nobtainedchieftable) = 1
' RayInterFace is restored here on the normal, stored-slot and failed-trace paths. The 90-degree
' exit returns before RayInterFace is changed, so it needs no restore.
LABEL:
        '18.10.11
        RayInterFace = tempRayInterFace

    End Sub


End Module
