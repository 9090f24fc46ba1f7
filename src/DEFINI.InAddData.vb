' Resets the module-level lens-system settings to defaults, then reads keyword-tagged lines from
' the file already open as number 5 and overwrites those defaults. Each line is split into tokens
' by repeated nextString calls against s_pointer. The first token selects a branch, and the
' remaining tokens are converted with Val into shared arrays mostly indexed by surface number.
' DRAW, NVARIAB, NVIGSET and NOPTELM carry a count and then consume that many further lines
' themselves. After the operand list is read, each operand is evaluated once through OperandFunc
' to seed its current and weighted values.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO


Partial Module DEFINI
    ''' <summary>
    ''' Expects file number 5 to be open for input. Keywords absent from the file keep the defaults
    ''' set below, and a first token matching no branch is passed over without effect.
    ''' </summary>
    Sub InAddData()

        Dim i, kk As Short

        Dim s1, s2, s3, s4 As String
        Dim t3, t12, t13, t14, t15, t16, t17, t18, t19, t20 As String
        Dim t30, t31, t32 As String
        Dim s5, s6, s7 As String
        Dim t21, t22, t23, t24, t25, t26, t27, t28, t29 As String
        Dim n As Short
        Dim v1 As Double
        Dim wsw As String
        Dim p, k As Short
        Dim IRay As Short

        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        t12 = ""
        t13 = ""
        t14 = ""
        t15 = ""
        t16 = ""
        t17 = ""
        s5 = ""
        s6 = ""
        t18 = ""
        t19 = ""
        t20 = ""
        t21 = ""
        t22 = ""
        t23 = ""
        t24 = ""
        t25 = ""
        t26 = ""
        t27 = ""
        t28 = ""
        t29 = ""
        t3 = ""
        s5 = ""
        s6 = ""
        s7 = ""
        t3 = ""
        t30 = ""
        t31 = ""
        t32 = ""
        p = 0
        ' Errors raised while reading jump to ErrorHandler, which closes file 5 and reports the
        ' error number.
        On Error GoTo ErrorHandler

        EvalMode = 0
        SysFieldSpec = 0             '初期値
        SAY0 = 1.0# : SAY1 = 1.0#    '絞り開口、初期値はＮＡ、0または負は無視
        ImgNA = 0.0# : ObjNA = 0.0#  '像空間、物空間開口数、初期値は0
        FNBY = 0.0#                  'F/# or NA  (前置D,後置Dは初期設定されない)
        SysApertureSpec = 0          '0 indicate EFL and F/# or NA are given.
        FANG = 0.00001               '最大画角
        SCY0 = -1 : SCY1 = 0         '半画角Tanの最大値、最小値
        ImgHT = 0.0#                 '最大像高さ
        SysMag = 0.0#                '倍率
        ' Object and back distances default to Th(0) and Th(Msurf - 1), so Th must already hold
        ' the current surfaces before this runs; a BEMAG line later replaces both.
        SysObj = Th(0) : SysBack = Th(Msurf - 1)   '物体、像位置

        SysFnp = 0.0#                '前側主平面からの焦点距離（符号は光線進行方向）
        SysSnp = 0.0#                '後側主平面から焦点までの距離

        ASTOP = 1                    '絞り面
        EntPupil = 0.0#
        ExtPupil = 0.0#
        ' IASTOP(2) mirrors ASTOP here, and the ASTOP branch below reassigns both IASTOP entries
        ' after reading.
        IASTOP(1) = 3 : IASTOP(2) = ASTOP  'Defalut 3
        IRefSphereImgPos = 0      'Defalut 0
        GThNbr(1) = 0 : GThNbr(2) = 0 : GThNbr(3) = 0
        '===============================================
        IncidentTelecen = 0        'False
        IRay = False               'added 2018/07/18
        AplanaticAiming = 1 '1 is for aplanatic aiming      added 2018/11/25
        WaveLen(1) = 0.587560
        WaveLen(2) = 0.486130
        WaveLen(3) = 0.656270
        WaveLen(4) = 0.546074
        WaveLen(5) = 0.4358343
        WaveWgt(1) = 1.0#
        WaveWgt(2) = 1.0#
        WaveWgt(3) = 1.0#
        WaveWgt(4) = 1.0#
        WaveWgt(5) = 1.0#
        RayAiming = False       'Defalut 0
        '------------------------------------------------------------------
        For i = 0 To Msurf
            Conic(i) = 0.0# : IASPV(i) = 0  '非球面データーのクリア
            COBS(i) = 0.0#  'clear obstruction
            IobsV(i) = 0   'clear obstruction
            ITILT(i) = 0  'clear TILT
        Next i
        ' Every surface starts with pick-up references 0 and coefficients 0, and only a PIKUP line
        ' changes them.
        For i = 0 To Msurf
            For k = 1 To 3
                PickRefSurf(i, k) = 0   'add 2019/11/22
                PickCoef(i, k) = 0.0
            Next k
        Next i
        ' Solve flags are cleared from surface 1 upward; SLVCV and SLVTH lines set them to 1 for
        ' the surfaces they name.
        For i = 1 To Msurf
            iSolvCv(i) = 0   'add 2019/11/21
            iSolvTh(i) = 0
            CvSolV(i) = 0.0#
            ThSolV(i) = 0.0#
        Next i
        Nvariab = 0                 '初期値
        Nvigset = 0                 'VIGNETTING 初期データー
        ' All five vignetting slots default to the full window: lower Y -1, upper Y +1 and upper X
        ' +1. NVIGSET continuation lines overwrite slots from 1 upward.
        For i = 1 To 5
            VigObjV(i) = 0.0#
            VigYLV(i) = -1.0#
            VigYUV(i) = 1.0#
            VigXUV(i) = 1.0#
        Next i
        Noperand = 0                'Optimize operand variables
        ' Optimisation iteration limits, search scopes and damping are reset here, and VSCOPE and
        ' DLSDFV lines in the file leave them unchanged.
        NM_ItMaxSave = NM_ItMaxDefault
        DlsIterMaxV = LM_ItMaxDefault
        VariabScope = 0.5
        CvScope = 0.05
        ThScope = 0.5
        ConicScope = 0.1
        CoefScope = 0.001
        AdScope = 0.0000001
        AeScope = 0.0000000001
        AfScope = 0.0000000000001
        AgScope = 0.0000000000000001
        N1scope = 0.5
        NVscope = 5
        DampIniV = 0.00000001
        DampScaleV = 10
        IterImproveV = 0.001
        Diff_Variab = 0.5
        Diff_Cv = 0.001
        Diff_Th = 0.001
        Diff_Conic = 0.001
        Diff_Coef = 0.0000001
        Diff_Ad = 0.00000001      'Original numerical differentiation, created 2017/11/23
        ' Each higher-order step is a thousandth of the one before: 1e-8 for Ad gives 1e-11 for
        ' Ae, 1e-14 for Af and 1e-17 for Ag.
        Diff_Ae = Diff_Ad * 1.0E-03
        Diff_Af = Diff_Ae * 1.0E-03
        Diff_Ag = Diff_Af * 1.0E-03
        Diff_N1 = 1.0E-04
        Diff_NV = 0.1
        ' Each pass reads one line and dispatches on its first token. Branches that take a count
        ' read their continuation lines inside the branch, so the outer loop resumes at the next
        ' keyword line.
        Do While Not EOF(5)
            wsw = LineInput(5)
            ' An empty line ends the whole read, not just the current keyword, so anything after
            ' it in the file is ignored.
            If wsw = "" Then Exit Sub
            ' The cursor is reset before each new line is tokenised, and the repeated nextString
            ' calls on that line then return its fields in order.
            s_pointer = 0
            nextString(wsw, s1)
            ' Field order: keyword, a token that is passed over, surface number, conic, then four
            ' aspheric coefficients in ASPV(n, 1..4). IASPV(n) = 1 marks the surface as aspheric,
            ' and Val turns a missing field into 0.
            If s1 = "ASPH" Then
                nextString(wsw, s2)

                nextString(wsw, t12)
                n = Val(t12)
                nextString(wsw, t13) : nextString(wsw, t14) : nextString(wsw, t15) : nextString(wsw, t16)
                nextString(wsw, t17)

                Conic(n) = Val(t13) : ASPV(n, 1) = Val(t14) : ASPV(n, 2) = Val(t15) : ASPV(n, 3) = Val(t16) : ASPV(n, 4) = Val(t17)
                IASPV(n) = 1
            ElseIf s1 = "TAD" Then
                nextString(wsw, t12)
                n = Val(t12)
                nextString(wsw, t18)

                ITILT(n) = Val(t18)

            ElseIf s1 = "TILT" Then
                nextString(wsw, t12)
                n = Val(t12)
                nextString(wsw, t19)
                TILT(n, 1) = Val(t19)

            ElseIf s1 = "DEC" Then
                nextString(wsw, t12)
                n = Val(t12)
                nextString(wsw, t23)
                DEC(n, 1) = Val(t23)
            ElseIf s1 = "PIKUP" Then
                ' Six fields follow the surface number: three reference surfaces, then three
                ' coefficients, stored in matching slots 1 to 3.
                nextString(wsw, t12)
                n = Val(t12)
                nextString(wsw, t28)
                PickRefSurf(n, 1) = Val(t28)
                nextString(wsw, t28)
                PickRefSurf(n, 2) = Val(t28)
                nextString(wsw, t28)
                PickRefSurf(n, 3) = Val(t28)
                nextString(wsw, t28)
                PickCoef(n, 1) = Val(t28)
                nextString(wsw, t28)
                PickCoef(n, 2) = Val(t28)
                nextString(wsw, t28)
                PickCoef(n, 3) = Val(t28)
            ElseIf s1 = "SLVCV" Then  'Add 2020/01/09
                ' SLVCV and SLVTH each set the solve flag for surface n and store the single
                ' target value that follows.
                nextString(wsw, t12)
                n = Val(t12)
                iSolvCv(n) = 1
                nextString(wsw, s2)
                CvSolV(n) = Val(s2)
            ElseIf s1 = "SLVTH" Then  'Add 2020/01/09
                nextString(wsw, t12)
                n = Val(t12)
                iSolvTh(n) = 1
                nextString(wsw, s2)
                ThSolV(n) = Val(s2)
            ElseIf s1 = "COBS" Then 'Add 2019/03/20
                nextString(wsw, t12)
                n = Val(t12)
                nextString(wsw, s2)
                COBS(n) = Val(s2)
                IobsV(n) = 1
            ElseIf s1 = "EMODE" Then
                nextString(wsw, s2)
                EvalMode = Val(s2)
            ElseIf s1 = "APERT" Then
                nextString(wsw, s2)
                SysApertureSpec = Val(s2)
                nextString(wsw, s2)
                ' Only SAY0 is made non-negative. For example, -2.5 is stored as 2.5, while SAY1
                ' keeps its sign.
                SAY0 = Val(s2) : If SAY0 < 0 Then SAY0 = -SAY0
                nextString(wsw, s2)
                SAY1 = Val(s2)
                nextString(wsw, s2)
                ImgNA = Val(s2)
                nextString(wsw, s2)
                ObjNA = Val(s2)
                nextString(wsw, s2)
                FNBY = Val(s2)
            ElseIf s1 = "FIELD" Then
                nextString(wsw, s2)
                SysFieldSpec = Val(s2)
                nextString(wsw, s2)
                FANG = Val(s2)
                nextString(wsw, s2)
                SCY0 = Val(s2)
                nextString(wsw, s2)
                SCY1 = Val(s2)
                nextString(wsw, s2)
                ImgHT = Val(s2)
            ElseIf s1 = "BEMAG" Then
                nextString(wsw, s2)
                SysMag = Val(s2)
                nextString(wsw, s2)
                SysObj = Val(s2)
                nextString(wsw, s2)
                SysBack = Val(s2)
                nextString(wsw, s2)
                SysFnp = Val(s2)
                nextString(wsw, s2)
                SysSnp = Val(s2)
            ElseIf s1 = "ASTOP" Then
                nextString(wsw, s2)
                ASTOP = Val(s2)
                ' A stop surface of 0 is promoted to 1, so ASTOP is never 0 after this line.
                If ASTOP = 0 Then ASTOP = 1
                nextString(wsw, s2)
                ' The two IASTOP fields are read to step past them, but the values kept are 3 and
                ' the final ASTOP. For example, "ASTOP 0 5 7" leaves ASTOP = 1, IASTOP(1) = 3 and
                ' IASTOP(2) = 1.
                IASTOP(1) = Val(s2)
                IASTOP(1) = 3 'Default
                nextString(wsw, s3)
                IASTOP(2) = Val(s3)
                IASTOP(2) = ASTOP
                nextString(wsw, s2)
                EntPupil = Val(s2)
                nextString(wsw, s2)
                ExtPupil = Val(s2)
            ElseIf s1 = "RSPH" Then
                nextString(wsw, s2)
                nextString(wsw, s2)
                kk = Val(s2)

            ElseIf s1 = "Itelecen" Then  'add 2018/07/18

                ' The same token sets both IncidentTelecen and the local IRay.
                nextString(wsw, s2)
                IncidentTelecen = Val(s2) 'added 2019/02/18
                IRay = Val(s2)              'added 2018/07/18
            ElseIf s1 = "AplanaAim" Or s1 = "RaySpr" Then
                ' Either keyword sets the same AplanaticAiming value.
                nextString(wsw, s2)
                AplanaticAiming = Val(s2)                   'added 2018/11/26

            ElseIf s1 = "RayAiming" Then
                nextString(wsw, s2)
                RayAiming = Val(s2)

            ElseIf s1 = "WaveLen" Then
                ' Exactly five values are read; missing trailing tokens become 0 through Val.
                For k = 1 To 5 'Use 5 wave lengths of indices
                    nextString(wsw, s2)
                    WaveLen(k) = Val(s2)
                Next k
            ElseIf s1 = "WaveWgt" Then
                For k = 1 To 5
                    nextString(wsw, s2)
                    WaveWgt(k) = Val(s2)
                Next k
            ElseIf s1 = "ZMGRP" Then
                For k = 1 To 3
                    nextString(wsw, s2)
                    GThNbr(k) = Val(s2)
                Next k

            ElseIf s1 = "DRAW" Then
                ' The token after DRAW is passed over; the next three give the object count and
                ' the two saved lengths.
                nextString(wsw, s2)
                nextString(wsw, s2)
                DrawObjNbrV = Val(s2)              'added 2018/12/28
                nextString(wsw, s2)
                LenBeforeUsaved = Val(s2)
                nextString(wsw, s2)
                LenAfterUsaved = Val(s2)
                ' Each of the DrawObjNbrV following lines has two leading tokens that are passed
                ' over, then object Y, object X, lower and upper reference, draw type and ray
                ' count. A count of 0 reads no extra lines.
                For i = 1 To DrawObjNbrV
                    wsw = LineInput(5)
                    s_pointer = 0
                    nextString(wsw, s1)
                    nextString(wsw, s2)
                    nextString(wsw, s3)
                    DrawObjYV(i) = Val(s3)              'added 2018/12/27

                    nextString(wsw, s3)
                    DrawObjXV(i) = Val(s3)              'added 2018/12/27

                    nextString(wsw, s3)
                    DrawRefVL(i) = Val(s3)              'added 2018/12/23

                    nextString(wsw, s3)
                    DrawRefVU(i) = Val(s3)              'added 2018/12/23

                    nextString(wsw, s3)
                    DrawTypV(i) = Val(s3)               'added 2018/12/23

                    nextString(wsw, s3)
                    DrawRaysNbrV(i) = Val(s3)           'added 2018/12/22
                Next i
            ElseIf s1 = "GRS1" Then
                nextString(wsw, s2)
                SAscaleV = Val(s2)              'added 2018/12/30
                nextString(wsw, s2)
                ASTscaleV = Val(s2)             'added 2018/12/30
                nextString(wsw, s2)
                DISscaleV = Val(s2)             'added 2018/12/30
                nextString(wsw, s2)
                COLscaleV = Val(s2)             'added 2018/12/30
                nextString(wsw, s2)
                COMscaleV = Val(s2)              'added 2018/12/31
            ElseIf s1 = "GRS2" Then
                nextString(wsw, s2)
                SpdPlotScale = Val(s2)          'added 2018/12/30
                nextString(wsw, s2)
                SPDstepV = Val(s2)              'added 2018/12/30
                nextString(wsw, s2)
                MTFfrqMax = Val(s2)             '   added 2019/03/01
                nextString(wsw, s2)
                MTFfrqInterval = Val(s2)       '   added 2019/03/01
            ElseIf s1 = "NVARIAB" Then

                nextString(wsw, s2)
                Nvariab = Val(s2)
                ' ReDim without Preserve sizes each array 0 to Nvariab and discards earlier
                ' contents; slot 0 is not filled by the loop below.
                ReDim VariabX(Nvariab)   '変数の値
                ReDim VariabXL(Nvariab)  '前の値
                ReDim GeC(Nvariab)
                ReDim BestC(Nvariab)
                ReDim GlobalBestC(Nvariab)
                ReDim VariabType(Nvariab)  '変数のタイプ
                ReDim VariabLo(Nvariab)
                ReDim VariabUp(Nvariab)
                ReDim VariabLoT(Nvariab)
                ReDim VariabUpT(Nvariab)
                ReDim VariabDeriv(Nvariab)
                ReDim VariabDerivT(Nvariab)
                ReDim VariabTemp(Nvariab)
                ReDim jVariab(Nvariab)

                ' Each variable line gives the type in field 2, the surface in field 3, lower and
                ' upper bounds in fields 4 and 5, and the derivative step in field 7.
                For i = 1 To Nvariab
                    wsw = LineInput(5)
                    s_pointer = 0
                    nextString(wsw, s1)
                    nextString(wsw, s2)
                    nextString(wsw, t12)
                    n = Val(t12)

                    nextString(wsw, t13)
                    nextString(wsw, t14)
                    nextString(wsw, t15)
                    nextString(wsw, t16)
                    jVariab(i) = n
                    VariabType(i) = s2
                    VariabLo(i) = Val(t13)
                    VariabUp(i) = Val(t14)
                    VariabDeriv(i) = Val(t16)
                Next i
            ElseIf s1 = "NVIGSET" Then
                nextString(wsw, s2)
                Nvigset = Val(s2)
                ' Each continuation line's first token is passed over, then object, lower Y, upper
                ' Y and upper X fill slot i.
                For i = 1 To Nvigset
                    wsw = LineInput(5)
                    s_pointer = 0
                    nextString(wsw, s1)
                    nextString(wsw, s2)
                    VigObjV(i) = Val(s2)
                    nextString(wsw, s2)
                    VigYLV(i) = Val(s2)
                    nextString(wsw, s2)
                    VigYUV(i) = Val(s2)
                    nextString(wsw, s2)
                    VigXUV(i) = Val(s2)
                Next i
            ElseIf s1 = "NOPTELM" Then
                nextString(wsw, s2)
                Noperand = Val(s2)
                ' All operand arrays are sized from the count in the file, including ROBUST lines
                ' that will not be stored.
                ReDim OpeType(Noperand)
                ReDim jsOpe(Noperand)   'Optimize function variable starting surface number
                ReDim jeOpe(Noperand)   'Optimize function variable ending surface number
                ReDim jOpe(Noperand)    'it is not used
                ReDim OpeTgtMode(Noperand)    '"HIB" "LOB" "DSP"
                ReDim OpeTarget(Noperand)
                ReDim OpeWeight(Noperand)
                ReDim OpeObj(Noperand)        'Object point
                ReDim OpeRefY(Noperand)         'Reference point Y
                ReDim OpeRefX(Noperand)         'Reference point X
                ReDim OpeElmt(Noperand)
                ReDim OpeValue(Noperand)
                ReDim OpeWeightedValue(Noperand)
                ' p counts the operands actually kept, so ROBUST lines do not take a slot; IRobust
                ' records whether any ROBUST line appeared.
                p = 0
                IRobust = 0
                For i = 1 To Noperand
                    wsw = LineInput(5)
                    s_pointer = 0
                    nextString(wsw, s1)
                    nextString(wsw, s2)
                    nextString(wsw, t12)
                    nextString(wsw, t13)
                    nextString(wsw, t14)
                    nextString(wsw, t15)
                    nextString(wsw, t16)
                    nextString(wsw, t17)
                    nextString(wsw, t18)
                    nextString(wsw, t19)
                    nextString(wsw, t20)
                    nextString(wsw, t21)
                    nextString(wsw, t22)
                    nextString(wsw, t23)

                    ' Six-letter operand codes are renamed to seven-character forms. Names ending
                    ' in a space then compare equal to codes padded by LSet in the Else branch.
                    If s2 = "RAYLC2" Then
                        s2 = "CH_LC2 "
                    ElseIf s2 = "RAYANY" Then
                        s2 = "RAYTANY"
                    ElseIf s2 = "RAYANX" Then
                        s2 = "RAYTANX"
                    ElseIf s2 = "RAYLC3" Then
                        s2 = "CH_LC3 "
                    ElseIf s2 = "RAYAST" Then
                        s2 = "CH_ASM "
                    ElseIf s2 = "RAYASS" Then
                        s2 = "CH_ASS "
                    ElseIf s2 = "RAYASD" Then
                        s2 = "CH_ASD "
                    ElseIf s2 = "RAYDIS" Then
                        s2 = "CH_DIS%"
                    ElseIf s2 = "RAYSPD" Then
                        ' RAYSPD also forces the end-surface field to 16 before it is stored in
                        ' jeOpe.
                        s2 = "SPDRAD " : t18 = 16
                    ElseIf s2 = "RAYIAN" Then
                        s2 = "RAYIANG"
                    ElseIf s2 = "RAYRAN" Then
                        s2 = "RAYRANG"
                    Else
                        ' LSet pads or cuts the code to exactly seven characters. For example,
                        ' "ROBUST" becomes "ROBUST " and matches the test below.
                        s2 = LSet(s2, 7)
                    End If
                    ' A ROBUST line only sets IRobust and stores nothing in the operand arrays.
                    If s2 = "ROBUST " Then
                        IRobust = 1
                        Continue For
                    Else
                        p = p + 1
                        OpeType(p) = s2
                        OpeObj(p) = Val(t12)
                        OpeRefY(p) = Val(t15) 'MTF Reference radius
                        OpeRefX(p) = Val(t16) 'MTF
                        jsOpe(p) = Val(t17) '  added 2017/06/29
                        ' For MiviroVtype 331 or lower, the starting surface is always 1, whatever
                        ' the file says.
                        If MiviroVtype <= 331 Then jsOpe(p) = 1
                        jeOpe(p) = Val(t18)
                        OpeTarget(p) = Val(t19)
                        OpeWeight(p) = Val(t20)
                        OpeElmt(p) = Val(t21)
                        OpeValue(p) = Val(t22)
                        OpeTgtMode(p) = t23
                    End If
                Next i
                ' Noperand shrinks to the kept count. With five lines of which one is ROBUST it
                ' becomes 4, while the arrays keep their larger size.
                Noperand = p
                ' The F1Vig limits come from the first vignetting set whose object value is
                ' exactly 1.0, otherwise they stay at the full window. Only sets already read are
                ' seen, so NVIGSET must come before NOPTELM in the file to take effect here.
                If IRobust Then
                    RobustFobY = 1.0#
                    F0VigYU = 1.0#
                    F1VigYL = -1.0#
                    F1VigYU = 1.0#
                    F1VigXU = 1.0#
                    For i = 1 To Nvigset
                        If VigObjV(i) = 1.0# Then
                            F1VigYL = VigYLV(i)
                            F1VigYU = VigYUV(i)
                            F1VigXU = VigXUV(i)
                            Exit For
                        End If
                    Next i
                End If
                For i = 1 To Noperand
                    ' A failing OperandFunc therefore does not abort the load, and running this on
                    ' every pass clears Err so the check sees only this operand. The setting stays
                    ' in force for the rest of the procedure, so later errors no longer reach
                    ' ErrorHandler.
                    On Error Resume Next
                    OperandFunc(i, v1)
                    ' A failed evaluation, or a result of 1e15 or more, is capped at 1e15 in both
                    ' the element and the weighted value.
                    If Err.Number <> 0 Or v1 >= 1.0E+15 Then
                        v1 = 1.0E+15
                        OpeElmt(i) = v1
                        OpeValue(i) = v1
                    Else
                        OpeElmt(i) = v1
                        ' HIB and LOB are one-sided targets that score 0 once satisfied, and DSP
                        ' always scores 0. For example, HIB with target 10 scores 0 for an element
                        ' of 8, while 12 with weight 2 gives (12 - 10)^2 * 2 = 8.
                        If OpeTgtMode(i) = "HIB" And OpeElmt(i) <= OpeTarget(i) Then
                            OpeValue(i) = 0.0#
                        ElseIf OpeTgtMode(i) = "LOB" And OpeTarget(i) <= OpeElmt(i) Then
                            OpeValue(i) = 0.0#
                        ElseIf OpeTgtMode(i) = "DSP" Then       'Data supplemented
                            OpeValue(i) = 0.0#
                        Else
                            OpeValue(i) = ((v1 - OpeTarget(i)) ^ 2) * OpeWeight(i)
                        End If
                    End If
                Next i
            ElseIf s1 = "VSCOPE" Then
                'the scope data in the file is not used
            ElseIf s1 = "DLSDFV" Then
                'the DLS data in the file is not used
            End If
        Loop
        ' Reached only when the file runs out; an empty line leaves through the earlier Exit Sub.
        Exit Sub
ErrorHandler:
        ' File 5 is closed here. Error 53 is reported as file not found, 76 as path not found, and
        ' any other error by its number; settings read before the error stay in place.
        FileClose(5)
        If Err.Number = 53 Then
            MsgBox("ファイルが見つかりません。(inadd)", MsgBoxStyle.OkOnly, AppName)
        ElseIf Err.Number = 76 Then
            MsgBox("パスが見つかりません。(inadd)", MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("ファイルエラー #" & CStr(Err.Number) & "(inadd)", MsgBoxStyle.OkOnly, AppName)
        End If

    End Sub

End Module
