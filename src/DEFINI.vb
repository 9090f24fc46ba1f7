' Keeps the program's global state in one module: licensing, demo and trial values, file and font
' defaults, editing flags, lens-surface and ray data, aspheric fit and plot scales, and large
' fixed-size work arrays, plus constant tables for colors, file attributes, message boxes and key
' codes. Module members are implicitly Shared and all are Public, so every form and routine reads
' and writes the same single copy, and a value set by one routine stays until another overwrites
' it. Only LensUpLimNbr has an initializer; every other field starts at its type default, and each
' array is allocated with fixed bounds when the module is first used. The one function,
' AutoRedraw, hands callers a Graphics that draws into a PictureBox's persistent bitmap.
Option Strict Off
Option Explicit On
Partial Module DEFINI

    Public AppHelpFile As String
    Public AppName As String
    ''' <summary>
    ''' Declared As Object, like many fields here; with Option Strict Off such fields take any value
    ''' and are used through late binding and implicit conversions, so a type mismatch shows up only
    ''' at run time as a conversion or member-access error.
    ''' </summary>
    Public VerNbr As Object
    Public CopyRight As Object
    Public BenOption As Object
    ''' <summary>
    ''' In VB.NET the trailing As clause applies to every name in a comma list, so LicenseDrive and
    ''' LicensePath are both Object; the same holds for every multi-name declaration in this module,
    ''' such as the six Double values on the TextA and TextB lines.
    ''' </summary>
    Public LicenseDrive, LicensePath As Object
    ' ベース構成年月日を示すための数値 ( 例: 10409 = 1997.4.9 ) 
    Public BaseDateV As Integer
    ' データ発行年月日を示すための数値 ( 例: 10523 = 1998.5.23 ) 
    Public IssueDateV As Integer
    Public TermLimitV As Integer
    Public UserInfo2, IssueDate, BaseDate, UserInfo1, UserInfo3, TermDates1 As Object
    Public SerialNbr, TermLimit, TermDates2 As Object
    '           USB Port use
    Public Pgene, Cgene As Object
    ''' <summary>
    ''' Long is 64-bit here, wider than the 32-bit Integer used for the packed date values above.
    ''' </summary>
    Public USBserial As Long
    Public UserRandom As Object
    Public ExecRandom As Object
    Public HostEther As Object
    ' SAMPLE ユーザー数
    Public SampNbr As Short

    '   支払い金額とデータ行数とを関連づけて設定 
    '   支払い金額が０の場合、デモ用をスタートする
    Public DemoFlag As Short
    Public TrialFlag As Short
    Public TutorialFlag As Short
    Public DemoLimit As Integer
    '     DemoIssue は現ファイルの RMS データより得た発行年月とする
    '     発行年月日を示すための数値 ( 例: 10111 = 1996.11.11 )
    Public DemoIssue As Integer
    Public DemoLimDataNbr1 As Short
    Public DemoLimDataNbr2 As Short
    Public DemoLimLensNbr1 As Short
    Public DemoLimLensNbr2 As Short
    Public DemoLimLensNbr3 As Short
    Public DemoLimLensNbr4 As Short
    Public DemoLimLensNbr5 As Short
    Public DemoLimLensNbr6 As Short

    Public LrowHeight As Short
    Public LcolWidth As Short
    Public MosWidth As Short
    Public InnerFlag As Short

    Public NhokanData As Short
    Public Nbunkatu As Short
    Public Nxystep As Short
    Public HokanHyoujiFlag As Short
    Public ZenGraFlag As Short
    Public DataShurui As Short

    Public Nstop As Short
    Public EntPos As Double
    Public RefSemi As Double

    ' 屈折率測定
    Public RayRefDelta, RayRefMaxkai, RayRefEps As Double

    'colors
    Public Const BLACK As Integer = &H0
    ''' <summary>
    ''' Colors are packed integers with red in the low byte, as the RGB function builds them: RED is
    ''' &amp;HFF, BLUE is &amp;HFF0000, and GREEN uses a green byte of &amp;HC0 rather than
    ''' &amp;HFF. They are plain integers, not Color values, so ColorTranslator.FromOle is one way
    ''' to turn them into a Color.
    ''' </summary>
    Public Const RED As Integer = &HFF
    Public Const GREEN As Integer = &HC000
    Public Const YELLOW As Integer = &HFFFF
    Public Const BLUE As Integer = &HFF0000
    Public Const MAGENTA As Integer = &HFF00FF
    Public Const CYAN As Integer = &HFFFF00
    Public Const WHITE As Integer = &HFFFFFF

    Public SplineFlag As Short
    Public DataLoLimNbr As Short
    Public DataUpLimNbr As Short
    Public DataFuncRenewed As Short
    Public NEditLines As Short
    Public CellForeColor As Object
    Public CellBackColor As Object
    Public ScaleType As Short
    Public KetaFlag As Short
    Public BenCount As Short
    Public HensuA As String
    Public HensuB As String
    Public CementFlag As Short
    Public YugenFlag As Short
    Public BendCv1 As Double
    Public BendCv2 As Double
    Public TextA1V, TextA2V, TextA3V As Double
    Public TextB1V, TextB2V, TextB3V As Double
    Public TextCv, TextDV, TextSV As Double
    Public BenBf21New, BenBf31Old, BenBfOld, BenBf21Old, BenBfNew, BenBf31New As Object
    Public ZenBf21New, ZenBf31Old, ZenBfOld, ZenBf21Old, ZenBfNew, ZenBf31New As Object
    Public BenBf21NewFlag, BenBf31OldFlag, BenBfOldFlag, BenBf21OldFlag, BenBfNewFlag, BenBf31NewFlag As Object
    Public ZenBf21NewFlag, ZenBf31OldFlag, ZenBfOldFlag, ZenBf21OldFlag, ZenBfNewFlag, ZenBf31NewFlag As Object

    ' データの表示フォーマット用パラメータ
    Public ColHaba As Integer

    ''' <summary>
    ''' File attribute bits that combine with Or; for example ATTR_READONLY Or ATTR_HIDDEN gives 3,
    ''' and ATTR_NORMAL being 0 means "no bits set" rather than a bit of its own.
    ''' </summary>
    Public Const ATTR_NORMAL As Short = &H0s
    Public Const ATTR_READONLY As Short = &H1s
    Public Const ATTR_HIDDEN As Short = &H2s
    Public Const ATTR_SYSTEM As Short = &H4s
    Public Const ATTR_VOLUME As Short = &H8s
    Public Const ATTR_DIRECTORY As Short = &H10s
    Public Const ATTR_ARCHIVE As Short = &H20s

    Public DefaultDrive As Object
    Public DefaultPath As Object
    Public DefaultPattern As String
    Public DefaultDataPath As String
    Public DefaultFuncPath As String
    Public DefaultDriveOld As Object
    Public DefaultPathOld As Object
    Public DefaultPatternOld As String

    Public CurDataDrv As String
    Public CurDataDir As String
    Public CurDataFile As String

    Public ToMIVIROFile As Object
    Public FromMIVIROFile As Object
    Public BubunStartV As Object
    Public BubunEndV As Object
    Public BubunTargetV As Object
    Public BubunFocus As Object
    Public StartNbrV As Short
    Public EndNbrV As Short

    Public ScaleNbrV As Double

    Public MsgPrintFlag As Short

    Public Houkou As Object

    Public ReturnBoxOld As Object

    Public ScrFontName As Object
    Public PrinFontName As Object
    Public ScrFontNameOld As Object
    Public PrinFontNameOLd As Object

    Public TansakuHantei As Object
    Public TansakuScale As Object
    Public TansakuHanteiBoxOld As Object
    Public TansakuScaleBoxOld As Object

    Public ShiftMode As Object
    Public ShiftModeBoxOld As Object

    Public NanameCheck As Short

    Public CamFrameTate As Double

    Public InsDelStartV As Short
    Public DataInsDelFlag As Short
    Public InsDelNbrV As Short
    Public KakuninFlag As Integer
    Public Mokuteki As Integer
    Public GrpAnaType As Short
    Public LensHeadder As String
    Public OcdyUsage As Object
    Public CamGraphGener As Object
    Public Finite As Object
    Public Gunsu As Object
    Public SuhyoTakasa As Object
    Public GunsuB As Short
    Public Tmag As Double
    Public FileIO As Object
    Public MaxDataMemory As Short
    Public LimDataMemory As Short
    Public MoveAutoFlag As Short
    Public TestRow As Integer
    Public TempRow As Integer
    Public TempCol As Integer
    Public TestCol As Integer
    Public dummy_return_flag As Short
    Public InsFlag As Object
    Public DelFlag As Short
    Public EntryNBrV As Double

    ''' <summary>
    ''' Message box style values are added together from separate groups, one from the button set (0
    ''' to 5), one icon (16 to 64), one default button (0, 256, 512) and a modality; for example
    ''' MB_YESNO + MB_ICONQUESTION + MB_DEFBUTTON2 gives 4 + 32 + 256 = 292.
    ''' </summary>
    Public Const MB_OK As Short = 0
    Public Const MB_OKCANCEL As Short = 1
    Public Const MB_ABORTRETRYIGNORE As Short = 2
    Public Const MB_YESNOCANCEL As Short = 3
    Public Const MB_YESNO As Short = 4
    Public Const MB_RETRYCANCEL As Short = 5
    Public Const MB_ICONSTOP As Short = 16
    Public Const MB_ICONQUESTION As Short = 32
    Public Const MB_ICONEXCLAMATION As Short = 48
    Public Const MB_ICONINFORMATION As Short = 64
    Public Const MB_APPLMODAL As Short = 0
    Public Const MB_DEFBUTTON1 As Short = 0
    Public Const MB_DEFBUTTON2 As Short = 256
    Public Const MB_DEFBUTTON3 As Short = 512
    Public Const MB_SYSTEMMODAL As Short = 4096

    ''' <summary>
    ''' Return codes of a message box, with the same numbers as the MsgBoxResult members, so the
    ''' result can be compared with them directly after a numeric conversion.
    ''' </summary>
    Public Const IDOK As Short = 1
    Public Const IDCANCEL As Short = 2
    Public Const IDABORT As Short = 3
    Public Const IDRETRY As Short = 4
    Public Const IDIGNORE As Short = 5
    Public Const IDYES As Short = 6
    Public Const IDNO As Short = 7

    'Define Const for ShortCut Key
    Public Const KEY_LBUTTON As Short = 1
    ''' <summary>
    ''' These are Windows virtual-key codes, the same numbers as the Keys enumeration, so KeyCode or
    ''' KeyValue from a key event compares directly; for example KEY_LEFT through KEY_DOWN, 37 to
    ''' 40, are the four arrow keys.
    ''' </summary>
    Public Const KEY_RBUTTON As Short = 2
    Public Const KEY_CANCEL As Short = 3
    Public Const KEY_MBUTTON As Short = 4
    Public Const KEY_BACK As Short = 8
    Public Const KEY_TAB As Short = 9
    Public Const KEY_CLEAR As Short = 12
    Public Const Key_Return As Short = 13
    Public Const Key_Shift As Short = 16
    Public Const KEY_CONTROL As Short = 17
    Public Const KEY_MENU As Short = 18
    Public Const KEY_PAUSE As Short = 19
    Public Const KEY_CAPITAL As Short = 20
    Public Const key_escape As Short = 27
    Public Const KEY_SPACE As Short = 32
    Public Const KEY_PRIOR As Short = 33
    Public Const KEY_NEXT As Short = 34
    Public Const KEY_END As Short = 35
    Public Const KEY_HOME As Short = 36
    Public Const KEY_LEFT As Short = 37
    Public Const KEY_UP As Short = 38
    Public Const KEY_RIGHT As Short = 39
    Public Const KEY_DOWN As Short = 40
    Public Const KEY_SELECT As Short = 41
    Public Const KEY_PRINT As Short = 42
    Public Const KEY_EXECUTE As Short = 43
    Public Const KEY_SNAPSHOT As Short = 44
    Public Const key_insert As Short = 45
    Public Const key_delete As Short = 46
    Public Const KEY_HELP As Short = 47

    ' 画面表示データの拡張子(文字列)
    Public Extension As String
    ' データファイル名(文字列)
    Public LensDataFile As String
    Public LensLoLimNbr As Short
    Public TADexist As Double
    Public Th0forPlot As Double
    Public BFforPlot As Double
    Public ICAOB As Short
    Public RayObjXV, RayObjYV, RayObjZV, RayObj4V, RayObj5V As Double
    Public RefSurfNbrV As Short
    Public RayRefYV, RayRefXV As Double
    Public WaveNbrV As Object
    Public GLcount As Short
    Public Nwave As Short
    Public Mcfg As Short
    Public NZvarTh As Short
    Public pai As Double
    Public PreDefocusV As Double
    Public gaikei As Object
    Public CamDefocusV As Object
    Public kaitenkaku As Short
    ''' <summary>
    ''' A compile-time constant of 1440; the step arrays declared further down have upper bound
    ''' 1460, so any index from 0 to KaitenMax fits in them.
    ''' </summary>
    Public Const KaitenMax As Short = 1440
    Public DeltaThV As Double
    Public Th1V, Th2V As Object
    Public Th3V As Short
    Public NstepV, CamTypeV, SstepV As Object
    Public EstepV As Short
    Public BstepMin, AstepMin, AstepMax, BstepMax, CstepMax As Object
    Public CstepMin As Double
    Public CamPrintFlag As Short
    Public PrinCentX, PrinCentY As Object
    Public PrinRadi As Double
    Public BtenXV As Object
    Public BtenYV As Double
    Public NstepBV, MstepBV As Object
    Public IcamHosei As Short
    Public DeltaTyokusen As Object
    Public DeltaKyokusen As Double
    Public UcamStartV, UcamStartxV As Object
    Public CamHabaV As Double
    Public SugakuMinus As Short
    Public ShiftY, ShiftX, UcamStartDV As Object
    Public YsaidaiJissunV As Double
    Public theta_before, theta_after, KuridasiType As Object
    Public BariNbrV, FcsNbrV, CompeNbrV As Short
    Public BfGivenV, ObjGivenV, ZtargetV As Double
    Public ZpOther As Short
    Public MoveStepNbrV As Short
    Public TotalMoveStepNbr As Short
    Public MaxMoveStepNbr As Short
    Public MaxMoveStepNbrLite As Short
    Public MoveDownFlag As Short
    Public Start_TempTh0, Start_TempTh1, Start_TempTh2, Start_TempTh3 As Double
    Public Start_tempback As Double
    Public Start_MaxDataMemory As Double
    Public AspD3data As Short
    Public AspD3func As Short
    Public AspError As Short
    Public ErrDataNbr As Short
    Public EditOpen As Short
    Public LensOrAsp As Short
    Public NewDataFlag As Short
    Public Asp_Title As String
    Public AspStepSV, AspStepEV, AspExtLV, AspExtUV As Short
    Public NDPstat, NDPend As Integer
    Public AspFuncVar, AspFuncFile, AspFuncTitle, AspStdIn, AspFuncVar2 As String
    Public AspType As Short
    Public AspFileDir, AspFilePath As Object
    Public AspDataFile, AspSolFile As String
    Public AspFileFlag, AspPNswitch As Object
    Public AspNumericTyp As Short
    Public AspPlotScale As Object
    Public AspSolCalxv, AspSolCalbv, AspSolCalFxv As Double
    Public AspIniSolFlag As Short
    Public InitAF, InitAD, InitCv, InitCC, InitAE, InitAG As Object
    Public ResAF, ResAD, ResCV, ResCC, ResAE, ResAG As Object
    Public AspPlotFlag As Short
    Public AspSplineMode As Short
    Public AspSizeF As SizeF
    Public NOBS As Integer
    Public NPARM As Short
    Public Ktyp As Short
    Public DataType As Short
    Public as_xsca, as_ydmax, as_xdmax, as_xzero, as_yzero, as_xdmin, as_ydmin, as_ysca As Double
    Public as_xbmin, as_xbzero, as_xbmax, as_xbsca As Double
    Public as_xscaS, as_ydmaxS, as_xdmaxS, as_xzeroS, as_yzeroS, as_xdminS, as_ydminS, as_yscaS As Double
    Public as_xpsca, as_ypsca As Double
    Public as_xzero_move, as_yzero_move As Double
    Public ypmin, xpmin, xpmax, ypmax As Double
    Public x_pys, x_pxs, x_pxe, x_pye As Double
    Public y_pys, y_pxs, y_pxe, y_pye As Double
    Public z_pys, z_pxs, z_pxe, z_pye As Double
    Public AspScaleFactor As Double
    Public AspZoomFactor As Double
    Public SplineType As Short
    Public xAlpha, yBeta As Double
    Public NakimaV As Short
    Public NwireV As Short
    Public MwireV As Short
    Public DatALPotFlag As Short
    Public WireFrameFlag As Short
    Public D3ColorFlag As Short
    Public D3ColorThickM As Short
    Public D3ColorThickN As Short
    Public D3orD2ColorType As Short
    Public D3Axis As Short
    Public ZahyoFlag As Short
    Public AspXmaxUv, AspXminUv, AspYminUv As Object
    Public AspYmaxUv As Double
    Public AspFitSel As Short
    Public NPARMV As Short

    Public Special As Object

    Public IDnumber As Short
    Public AccessNumber As Object
    Public UserCode As Object
    Public TermLimitT As Object
    Public AccessEntryCount As Short
    ' Original save path directory
    Public SavePath As Object

    ''' <summary>
    ''' Platform-invoke declaration with no parameters; the DLL is loaded on the first call, not
    ''' when the module starts, so a missing or unloadable DLL raises DllNotFoundException or
    ''' EntryPointNotFoundException only at that call.
    ''' </summary>
    Public Declare Ansi Function AspRf2 Lib "AspRg2.dll" () As Short

    ''' <summary>
    ''' An array declared X(n) has n + 1 elements, indices 0 to n, so each step array holds 1461
    ''' values; these bounds are fixed unless a ReDim changes them.
    ''' </summary>
    Public Xstep(1460) As Double
    Public XXstep(1460) As Double
    Public Ystep(1460) As Double
    Public Tstep(1460) As Double
    ''' <summary>
    ''' Each array bounded at 65536 holds 65537 doubles, 524,296 bytes, and the nine such Double
    ''' arrays reserve about 4.7 MB for the life of the process.
    ''' </summary>
    Public Xdata(65536) As Double
    Public Ydata(65536) As Double
    Public XCdata(65536) As Double
    Public YCdata(65536) As Double
    Public Xdatb(65536) As Double
    Public XCdatb(65536) As Double
    ''' <summary>
    ''' Short elements hold only -32768 to 32767, so assigning a value outside that range raises an
    ''' OverflowException.
    ''' </summary>
    Public Ydpmin(8192) As Short
    Public Ydpmax(8192) As Short
    Public XFdata(65536) As Double
    Public XFdatb(65536) As Double
    Public YFdata(65536) As Double
    Public EditBufX1(1024) As Double
    Public EditBufX2(1024) As Double
    Public EditBufF(1024) As Double
    Public EditBufL1(100) As Double
    Public EditBufL2(100) As Double
    Public EditBufL3(100, 3) As Double
    Public EditBufClap(100) As Double
    Public EditBufObst(100) As Double
    ''' <summary>
    ''' Object array elements start as Nothing, so reading one before it is assigned yields Nothing
    ''' rather than zero or an empty string.
    ''' </summary>
    Public EnvData(100, 5) As Object
    Public EnvTest(50) As Object
    Public Head(10) As Object
    Public Ustr(10) As Object
    Public Vstr(10) As Object
    Public DataText(100) As Object
    ''' <summary>
    ''' 1002 rows by 13 columns; DataMemory2, DataMemoryZ and MoveMemory have exactly this shape, so
    ''' a row and column index valid in one is valid in the others.
    ''' </summary>
    Public DataMemory(1001, 12) As Double
    Public DataMemory2(1001, 12) As Double
    Public DataMemoryZ(1001, 12) As Double
    Public ChiefMemory(12) As Double
    ''' <summary>
    ''' The only field with an initializer; 99 lies inside the 0 to 104 range of the surface arrays
    ''' that follow.
    ''' </summary>
    Public LensUpLimNbr As Short = 99
    ''' <summary>
    ''' The surface arrays share upper bound 104, 105 entries, and each Temp twin such as RdTemp,
    ''' CvTemp, ThTemp and RnTemp has the same shape as its partner, with Rn and RnTemp 105 by 6.
    ''' </summary>
    Public Rd(104) As Double
    Public RdTemp(104) As Double
    Public cv(104) As Double
    Public CvTemp(104) As Double
    Public Th(104) As Double
    Public ThTemp(104) As Double
    Public Rn(104, 5) As Double
    Public RnTemp(104, 5) As Double
    Public GTP(104) As Object
    Public IREFL(104) As Object
    Public IASPV(104) As Short
    Public ASPV(104, 4) As Double
    Public Conic(104) As Double
    Public ITILT(104) As Short
    Public TILT(104, 3) As Double
    Public DEC(104, 2) As Double
    Public IobsV(104) As Short
    Public ObsYV(104) As Double
    Public ObsXV(104) As Double
    Public DataTemp(104) As Double
    Public Clap(104) As Double
    Public COBS(104) As Double
    Public IClap(104) As Short
    Public CAcom(104) As String
    Public Uclap(104) As Double
    Public GLname(104) As String
    ''' <summary>
    ''' GLnameC, GLnbrWave and GLindx share the first bound 200, so one index addresses the same
    ''' slot in all three.
    ''' </summary>
    Public GLnameC(200) As String
    Public GLnbrWave(200) As Short
    Public GLindx(200, 5) As Double
    Public SPCom(104) As String
    Public TH_T(104) As Double
    Public ZvarTh(5) As Double
    Public IZvarTh(5) As Short
    ''' <summary>
    ''' These nine arrays each hold five values, indices 0 to 4.
    ''' </summary>
    Public FNP(4) As Double
    Public SNP(4) As Double
    Public FF(4) As Double
    Public BF(4) As Double
    Public Efl(4) As Double
    Public Bt(4) As Double
    Public Pwr(4) As Double
    Public TTL(4) As Double
    Public BETA(4) As Double
    ''' <summary>
    ''' Object arrays of 1461 entries, each Nothing until set, unlike the Double step arrays above,
    ''' which start at zero.
    ''' </summary>
    Public Astep(1460) As Object
    Public Bstep(1460) As Object
    Public Cstep(1460) As Object
    Public Dstep(1460) As Object
    Public Fstep(1460) As Object
    Public MoveMemory(1001, 12) As Double
    Public AspKeiLabel(100) As String
    Public AspTheta(100) As Double
    Public AspThetaIni(100) As Double
    Public YdataIni(1024) As Double
    Public YdataSol(1024) As Double
    Public ParmV(100) As Double

    ''' <summary>
    ''' Returns a Graphics that draws into the PictureBox's Image, so what is drawn stays in the
    ''' bitmap and is shown on each repaint; drawing does not itself refresh the control, so callers
    ''' need Invalidate or Refresh to see it. The returned Graphics is disposable and belongs to the
    ''' caller.
    ''' </summary>
    Public Function AutoRedraw(ByVal pict As PictureBox) As Graphics
        ' A bitmap is created only when no image exists yet, sized to the current client area;
        ' later calls reuse it even if the control has since been resized, and a zero width or
        ' height makes the Bitmap constructor throw ArgumentException.
        If pict.Image Is Nothing Then pict.Image = New Bitmap(pict.ClientRectangle.Width, pict.ClientRectangle.Height)
        ' Every call wraps the same image in a new Graphics, so successive callers draw onto one
        ' shared picture.
        Return Graphics.FromImage(pict.Image)
    End Function

End Module
