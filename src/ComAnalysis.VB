Partial Module ComAnalysis
    Public DLLflag As Short = 0  'flag that MIVIRO.dll is called from outside 
    Public LanguageU As Short = 0

    Public MojiEfl As String = "" 'for EFL mesaage

    Public CLAP1Y As Double = 1.0#

    Public CenEpsD As Double = 0.0#

    Public Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer,
                 ByVal hWndInsertAfter As Integer, ByVal X As Integer,
                 ByVal Y As Integer, ByVal CX As Integer,
                 ByVal CY As Integer, ByVal wFlags As Integer) As Integer

    Public LensDrawCallFlag As Integer = 0

    Public GraphInterface As Integer = 0

    Public GraphReportLensFlag As Integer = 0 'GRAPH REPORT for LENS

    'GraphReportFlag: Close LENS window in one array for movie 'GRAPH REPORT for LENS

    Public LensDrawnOrigTop, LensDrawnOrigLeft As Integer  'original position of Lens Window
    Public LensDrawnOrigFlag As Integer = 0

    Public FormOrPicFlag As Integer = 1 'form:1

    Public GraphReportExeCount As Short = 0 'newly called: 0:GRAPH REPORT for LENS  'Scheme drawing

    Public GraphReportFlag As Integer = 0

    Public SchemeWidthIni As Integer = 550
    Public SchemeHeightIni As Integer = 450
    'initial value of scheme window at the start time of MIVIRO  'Scheme drawing
    'for using SchemeWidthIni in module PlotDIAG
    'obtains from NtbkOpe at its start time

    Public WavelenOld(5), RnOld(5) As Double  'WaveLen and Refractive index stack at CtlgReading

    Public GRMMTF As Short = 0           ' 0: draw now ,  1: not yet draw, 2: done

    Public NcountDY(5, 5) 'to indicate number of lines in log-file
    Public XplWork(5, 5, 21), YplWork(5, 5, 21) As Single
    'minimum value of ymax for each color,object and field
    'index 0 of Ncount for preventing index out of range error

    Public MyCtlgFlg As Short = 0  'for Mycatalog reading and sampe show -->2019.12.21

    Public LdrawOpt As Single = 0.0#

    Public Test_sw As New System.Diagnostics.Stopwatch()
    Public Test_ElapsedTime As String

    Public mmSPDwaveNbr As Short
    Public mmPVopdLim As Double
    Public mmNPupilDev As Short
    Public mmNfftGrid As Short
    Public mmDefocusZ As Double
    Public mmNpupilFFT As Double
    Public YshiftRSPH As Double
    Public PaintOrResize As String
    Public LdrawImage As Bitmap
    Public AddressImage As Bitmap
    Public LondiImage As Bitmap
    Public MtfImage As Bitmap
    Public SchemeTop As Integer
    Public SChemeLeft As Integer
    Public SchemeWidth As Integer
    Public SchemeHeight As Integer
    Public FftDirectFlag As Short
    Public Egene As Object
    Public ProgType As String
    Public ProgTypeRan As String
    Public UgVgFlag As Short
    Public NwaveOld As Short
    Public WorkName As String
    Public UserGlassName As String
    Public IinputCheck As Short
    Public IinputCancel As Short
    Public iSearchSurf As Object
    Public jGnameColumn As Object
    Public MaxSagStep As Short
    Public NsagStep As Short
    Public FileText As String

#Region "CATALOG DATA"
    Public MiviroExt As Integer = 0 'MIVIRO file directory when "SaveFileAs

    Public SchottName(200), HoyaName(250), OharaName(200), HikariName(200), SumitaName(200) As String
    'refractive index for some wavelength
    Public SchottIndex(200, 7), HoyaIndex(250, 7), OharaIndex(200, 7), HikariIndex(200, 7), SumitaIndex(200, 7) As Double
    'dispersion formula coefficient
    Public SchottCoef(200, 10), HoyaCoef(250, 10), OharaCoef(200, 10), HikariCoef(200, 10), SumitaCoef(200, 10) As Double
    ' number of independet variables
    Public NSchottCoef As Short = 6  'SCHOTT
    Public NHoyaCoef As Short = 6   'HOYA
    Public NOharaCoef As Short = 6  ' OHARA
    Public NHikariCoef As Short = 9 'Hikari
    Public NSumitaCoef As Short = 6  'SUMITA

    Public NbrSchott As Short
    Public NbrHoya As Short
    Public NbrOhara As Short
    Public NbrHikari As Short
    Public NbrSumita As Short

    'User-defined Sellmeier coef list
    Public UserCoefType As String
    Public UserCoef(200, 10) As Double
    Public RNwork(5) As Double 'working storage for interporate RN
    Public RNcallFlag As Short = 0
    Public GLsave As Short = 0

    Public RN1text As String 'GL NAME
    Public RN2text As String 'GL NAME
    Public RN3text As String 'GL NAME
    Public RN4text As String 'GL NAME
    Public RN5text As String 'GL NAME 'PLG
#End Region

    Public RobustFobY As Double = 1.0#
    Public F0VigYU As Double = 1.0#
    Public F1VigYL As Double = -1.0#
    Public F1VigYU As Double = 1.0#
    Public F1VigXU As Double = 1.0#
    Public RobustMsg As String = ""
    Public IRobust As Short = 0
    Public VigObjV(5) As Double
    Public VigYLV(5) As Double
    Public VigYUV(5) As Double
    Public VigXUV(5) As Double
    Public VigEval As Short = 0
    Public GEflag As Short = 0
    Public EscIterMaxV As Short = 10
    Public EscapeHsV As Double = 0.1
    Public EscHscaleV As Double = 2.0#
    Public EscapeWsV As Double = 0.1
    Public EscWscaleV As Double = 1.3
    Public EscapeDtTV As Double = 3.0#
    Public InterruptQuit As Short = 0
    Public ge_soltol As Double = 0.01
    Public ge_height_mult As Double = 2.0#
    Public ge_width_mult As Double = 1.3
    Public ge_vigbotfy As Double = -0.7
    Public ge_vigtopfy As Double = 0.7
    Public ge_cvtypwgt As Double = 1000.0#
    Public ge_thtypwgt As Double = 1.0#
    Public ge_rntypwgt As Double = 10.0#
    Public ge_dntypwgt As Double = 1.0#
    Public DlsIterMaxV As Short = 30
    Public DampIniV As Double = 0.00000001
    Public DampScaleV As Double = 10.0#
    Public IterImproveV As Double = 0.001
    Public DlsMuvalDefault As Double = 1.0#
    Public DLSflag As Short = 0
    Public ChiefCOY(104) As Double
    Public SagSurfV As Short = 0
    Public SagYV As Double = 0.0#
    Public SagXV As Double = 0.0#
    Public SagZV As Double = 0.0#
    Public LDrow As Short = 0
    Public LDcol As Short = 0
    Public LDhilight As Short = 0
    Public ObjMinus As Short = 0
    Public EditingOperandCall As Short = 0
    Public OPD3DScale As Double = 1.0#
    Public Language As String = "JPN"
    Public DevelopMode As Short = 0
    Public DiffNote As Short = 0
    Public PsfSize As Short = 0
    Public DispPVopdLim As Short = 0
    Public DispChiefOpd As Short = 0
    Public MMtfClipFlag As Short = 0
    Public DispRefSPH As Short = 0
    Public UserRefSPH As Short = 0
    Public DispBfPos As Short = 0
    Public AbbeEntryFlag As Short = 0
    Public GE_SolDist As Short = 0
    Public MnuZm As Short = 0
    Public MnuDirect As Short = 1
    Public MnuDls As Short = 0
    Public DispRN As Short = 0
    Public DispDG As Short = 0
    Public AspGWa As Integer = 650
    Public AspGHa As Integer = 650
    Public AspGWb As Integer = 650
    Public AspGHb As Integer = 650
    Public AspG2W0 As Integer = 650
    Public AspG2H0 As Integer = 720
    Public AspG2W1 As Integer = 650
    Public AspG2H1 As Integer = 720
    Public AspG2W2 As Integer = 650
    Public AspG2H2 As Integer = 720
    Public AspG2W3 As Integer = 650
    Public AspG2H3 As Integer = 720
    Public OutAYa As Integer = 30
    Public OutAXa As Integer = 50
    Public OutAYb As Integer = 30
    Public OutAXb As Integer = 50
    Public OutA2Ya As Integer = 30
    Public OutA2Xa As Integer = 50
    Public OutA2Yb As Integer = 30
    Public OutA2Xb As Integer = 50
    Public DyMax(5) As Double
    Public DyMin(5) As Double
    Public DxMax(5) As Double
    Public DxMin(5) As Double
    Public ImageDirectionCheck As Integer = 0
    Public FanYimgDirChk(5, 5, 21) As Short
    Public FanXimgDirChk(5, 5, 21) As Short
    Public DirectionMessageOut As Integer = 0
    Public MTFObj(5) As Double
    Public MTFCht(5) As Double
    Public MTFChCos(5) As Double
    Public MMTFG(5, 2, 21) As Double
    Public MTFDGflag(5) As Short
    Public MMTFtyp(5) As Short
    Public ChiefImgY(5) As Double
    Public ChiefImgX(5) As Double
    Public TempObjHtRates(31) As Double
    Public RelStageFlag As Integer = 0
    Public RelStageFlagSP As String = ""
    Public MessageForESC As Short = 0
    Public iSolvCv(104) As Short
    Public iSolvTh(104) As Short
    Public CvSolV(104) As Double
    Public ThSolV(104) As Double
    Public PickCoef(104, 3) As Double
    Public PickRefSurf(104, 3) As Short
    Public CutOffRay(12) As Double
    Public ValleyOpdCheck(5) As Double
    Public PeakOpdCheck(5) As Double
    Public PVopdCheck(5) As Double
    Public PVopdLimDefault As Double = 2.5
    Public Seidel3V(104, 7) As Double
    Public PLObjY(31) As Double
    Public PLAxialY(31) As Double
    Public PLChiefErCode(31) As Short
    Public PLChiefErSurf(31) As Short
    Public PLAstY(31) As Double
    Public PLAstX(31) As Double
    Public PLAstD(31) As Double
    Public PLColor(5, 31) As Double
    Public PLDist(31) As Double
    Public PLFanYref(31) As Double
    Public PLFanDY(5, 31) As Double
    Public PLFanDYA(5, 31) As Double
    Public PLFanLAY(5, 31) As Double
    Public PLFanYErCode(5, 31) As Short
    Public PLFanYErSurf(5, 31) As Short
    Public iFanChiefError(5) As Short
    Public FanObjYV(5) As Double
    Public FanChiefYheight(5) As Double
    Public YFanYreL(21) As Double
    Public YFanYref(21) As Double
    Public YFanXref(21) As Double
    Public YFanDY(5, 5, 21) As Double
    Public YFanDYA(5, 5, 21) As Double
    Public YFanDX(5, 5, 21) As Double
    Public YFanDXA(5, 5, 21) As Double
    Public YFanLAY(5, 5, 21) As Double
    Public FanYErCode(5, 5, 21) As Short
    Public FanYErSurf(5, 5, 21) As Short
    Public XFanXreL(21) As Double
    Public XFanYref(21) As Double
    Public XFanXref(21) As Double
    Public XFanDY(5, 5, 21) As Double
    Public XFanDYA(5, 5, 21) As Double
    Public XFanDX(5, 5, 21) As Double
    Public XFanDXA(5, 5, 21) As Double
    Public XFanLAX(5, 5, 21) As Double
    Public FanXErCode(5, 5, 21) As Short
    Public FanXErSurf(5, 5, 21) As Short
    Public FanStopY(5, 21) As Double
    Public FanStopX(5, 21) As Double
    Public FanStopR(5, 21) As Double
    Public SpdMemory(65536, 12) As Double
    Public SpdWV1(65536, 12) As Double
    Public Nspdi(5) As Integer
    Public Nspdii(5) As Integer
    Public PupilMemory(65536, 2) As Double
    Public IPupilMemory(65536) As Short
    Public Npupili(5) As Integer
    Public Npupilii(5) As Integer
    Public SPDR(5) As Object
    Public SPDX(5) As Object
    Public SPDY(5) As Object
    Public DiffLimit(5) As Object
    Public SPDYcent(5) As Double
    Public SPDXcent(5) As Double
    Public SPDtran(65536, 5) As Double
    Public SPDYsave(65536, 5) As Double
    Public SPDXsave(65536, 5) As Double
    Public NSPDsave(5) As Integer
    Public NSPDtran(5) As Integer
    Public OpdMemory(65536, 15) As Double
    Public Xpltemp(101) As Double
    Public Ypltemp(101) As Double
    Public MTFG(2, 21) As Double
    Public MtfFrequency(21) As Double
    Public CutOffFrqiW(5) As Double
    Public IASTOP(2) As Short
    Public tempIASTOP(2) As Short
    Public IERRAY(2) As Short
    Public Ray(104, 15) As Object
    Public PAY(104) As Double
    Public PUY(104) As Double
    Public PCY(104) As Double
    Public PUCY(104) As Double
    Public PACY(104) As Double
    Public WaveLen(5) As Double
    Public WaveWgt(5) As Double
    Public GThNbr(4) As Short
    Public DrawRaysNbrV(10) As Short
    Public DrawObjYV(10) As Double
    Public DrawObjXV(10) As Double
    Public DrawRefVL(10) As Double
    Public DrawRefVU(10) As Double
    Public DrawTypV(10) As Short
    Public EditRd(104) As Double
    Public EditCv(104) As Double
    Public EditTh(104) As Double
    Public EditGLname(104) As String
    Public EditGTP(104) As Object
    Public EditIREFL(104) As Object
    Public EditRn(104, 5) As Double
    Public EditClap(104) As Double
    Public EditCOBS(104) As Double
    Public EditIClap(104) As Short
    Public EditUclap(104) As Double
    Public EditIobsV(104) As Short
    Public EditObsYV(104) As Double
    Public EditCAcom(104) As String
    Public EditSPCom(104) As String
    Public EditIASPV(104) As Short
    Public EditASPV(104, 4) As Double
    Public EditConic(104) As Double
    Public EditITILT(104) As Short
    Public EditTILT(104, 3) As Double
    Public EditDEC(104, 2) As Double
    Public CLAPforPLot(104) As Double
    Public Thz(104) As Double
    Public ChiefRayPlotFlag As Short = 0


#Region "RETICLE DATA"

    'reticle setup data  'PLG

#End Region

    'SPD instruction  00619
    Public SPDcallFlag As Short = 0  ' calling order flag
    'vignetting setting  'VigFct
    Public Nvigset As Integer ' number of field to be vignette set
    Public INDEXofVIGSET As Short 'index of field to be vignette set
    'escape condition  'esc' EscMech
    Public EscapeHV As Double 'required relative half image height
    Public EscapeHVtemp As Double
    Public EscapeWV As Double 'escape threshold wavefront abberation
    Public EscFunV As Double  ' merit fucntion for both ele.
    Public EscIterSave As Short ' esc iteration time at the save without esc
    Public IncludeEscFlag As Short  'to make certain the esc, is included
    Public DampEndV As Double  'dlsdampini*dlsdampscale**(trace-2)
    Public DlsMuval As Double  ' given damping factor
    Public SphereEXorig As Double 'new, for recovering original sphere ex, for uncheck Rsph

#Region "LENS DRAW"
    '002008 for LdrawUser
    Public MojiSave As String  'wave char widtn avoid overlap
    Public RoutWidth, RoutHeight As Integer 'form width/hight: not chang like shrink
    Public HyoujiWidth, HyoujiHeight As Integer

#Region "LENS DRAW OUTPUT POSITION [LdrawUser]"

    Public OutPX, OutPY, OutQX, OutQY As Integer
    Public OutGX, OutGY, OutLY, OutLX, OutGCY, OutGCX, OutLCY, OutLCX As Integer
    Public OutPSY, OutPSX, OutCHY, OutCHX, OutTAY, OutTAX As Integer
    Public OutHOY, OutHOX, OutZGY, OutZGX, OutSLY, OutSLX, OutPKY, OutPKX, OutLFY, OutLFX As Integer
    Public OutNLY, OutNLX, OutNMY, OutNMX, OutELY, OutELX  As Integer
    Public OutVBY, OutVBX As Integer 'vB:Vig Balance
    Public OutOHY, OutOHX As Integer 'oH=output optical path difference on the paraxial image place
#End Region

    Public DyMaxAll, DxMaxAll, DyMinAll, DxMinAll As Double

    Public Const PAIU As Double = 3.14159265358979

#End Region

    'for response data  0672 at ObjDistControl
    Public CaObOffFlag As Short 'Calculate Objective Flag: distinguishes
    Public ChiefErrMessageDispFlag As Short 'set the "chief ray error" is displayed if it occur only one field

    Public iMTFfield As Short ' graph output order when MTF 0818
    Public iCheckOPD As Short
    Public MRUListNbr As Short 'MintofRefUnitList

#Region "USED WITHIN PitchChiefRay"
    Public ChiefEntL, ChiefEntK, ChiefEntM As Double
    Public ChiefExitL, ChiefExitK, ChiefExitM As Double
    Public SphereImY1, SphereImR1, OPLchief1, PlaneYeCt1 As Double
    Public yIMG1, xIMG1, TFS1, SFS1, DIST1, OpdCenter As Double
#End Region
    'RAYGET0 &RAY OUTPUT for confirming  NA usedwithin RealNAImg
    Public CurrentWave As Short
    'for real NA calculation usedwithin RealNAImg
    Public RealNA, RealFNBY As Double
    'prvent illegal REAL NA calc when bot numeraperture and fNbY is set
    Public RealNAFlag As Short

    Public TempObjHtRate As Double
    'obj height ratio  for angle calc. in Paraxial Calculataion
    'Stop button expression

    'LET's draw
    Public LdrawTop As Integer
    Public LdrawLeft As Integer
    Public LdrawWidth As Integer
    Public LdrawHeight As Integer
    Public LdrawState As Integer
    Public LdrawWidthIni As Integer = 800
    Public LdrawHeightIni As Integer = 600
    Public OptimHyoujiTop As Single 'BACK FROM STOP button ENABLED MODE
    Public OptimHyoujiLeft As Single 'BACK FROM STOP button ENABLED MODE
    Public OptimHyoujiWidth As Single 'OPT
    Public OptimHyoujiHeight As Single 'OPT
    Public OperandTop As Single 'OPERAND values panel position
    Public OperandLeft As Single
    Public OperandWidth As Single
    Public OperandHeight As Single

    Public VariabTop As Single 'VARIABLE value pane position
    Public VariabLeft As Single
    Public VariabWidth As Single
    Public VariabHeight As Single

    Public OptimTop As Single 'Optimization ROW388
    Public OptimLeft As Single
    Public OptimWidth As Single
    Public OptimHeight As Single
    'Save form position for startup msgbox at NtbkOpe
    'Set RayAimingEasy to 1 for Easy Ray Aiming 13 UgVG (1 +1 -1 ) : 4 FanG0 -(8 =1 -1 -1 +1 +1 +1 +1 ) up to 17
    ' 9 Chief : 6 LX
    Public RayAimingEasy As Short
    'max number  for step wide Aiming rays to pupil surround
    Public SAYwide As Double
    ' Set RayAiming to 1 for All stop Ray Aiming
    Public RayAiming As Short

    Public PlaneYeRm, PlaneXeRm, PlaneZeRm As Double

    'temp value for cocurent ray tracing

    ''' <summary>
    ''' The *1 values are entrance heights on surface 1, and the *stp values are the same rays'
    ''' heights at the stop.
    ''' </summary>
    Public RimYU1 As Double
    Public RimYL1 As Double
    Public RimXU1 As Double
    Public RimYUstp As Double
    Public RimYLstp As Double
    Public RimXUstp As Double
    Public PlaneY1, PlaneX1, PlaneZ1 As Double
    Public PlaneYe As Double
    Public PlaneXe As Double
    Public PlaneZe As Double
    'for SkipFitting for spot anysis data
    Public FitFlag As Short
    'for multi - wavelength spoot deptiction
    Public MultiComaSpot As Short

    Public EnterKeyFlag As Integer
    Public EditSelStart, EditSelEnd As Integer
    Public EvalInterFace As Short
    Public MiviroVtype As Short 'for setting OtherVersion.vbp
    Public MsgEraceState As Short 'for alarm box of illegalDirection
    'for earthquake control 1005
    Public FinInf As Double
    Public FinInfStr As String
    Public ThMax As Double
    Public ThMaxStr As String

    Public Esc_ON As Short 'esc done

    Public ScrWidth As Double 'pixel
    Public iSolvSurf As Short  : Public iSolvType As Short
    Public iPickRTG As Short : Public iPickSurf As Short
    Public tempPickCoef As Short

#Region "Y-DIRECTION BEST IMAGE SEARCH [ComOptYbisBest]"
    Public ValleyOpd As Double
    Public PeakOpd As Double
    Public PVopd As Double
    Public PVopdLim As Double
#End Region

    'Best image plane search by sub ComOptYbisBest and report the area bound by PVopdLi
    'Report OPD equal or exceed PVopdLim   PVopdLim=0: Report PVval unconditionally.
    Public ImageOpdError As Short
    Public NoOpdRequest As Short
    'Sub ImgGrid plot real beam spot dix by the routine conains this sub
    Public LwinTop As Short
    Public LwinLeft As Short

    Public LwinWidth As Short
    'distinguish the running MIVIRO or setup file reading
    Public LwinHeight As Short
    'location of Widon earsed just before the Save with waing sheet
    Public LwinState As Short
    'obtained raytracing program does not major funtion
    Public AplanaticAiming As Short

    Public YcosLo As Double
    Public YcosUp As Double
    Public YcosCen As Double
    Public XcosLo As Double 'MinCOS Y-Z-ditection on the rim upper rim center
    Public XcosUp As Double 'MinCOS Y-Z-ditection on the rim upper rim center
    Public XcosCen As Double 'MinCOS Y-Z-ditection on the rim upper rim center 'PLG
    Public Ycos0X As Double 'for < not abbrked 460> 1207

    Public ZcosLo As Double
    Public ZcosUp As Double
    Public ZcosCen As Double
    Public RayPupilY As Double
    'save yraypupili & xray pupill = PlaneYE, xlPaeneXe
    Public RayPupilX As Double

    Public ChiefRayError As Short

#Region "GRAPH WINDOW SHIRINKKING EXPANDTION [MainResize]"
    Public MwinLeft As Short
    'current main window position
    Public MwinTop As Short
    Public MwinState As Short
    'current graph window position ' in COM.VB
    Public MwinHeight As Single
    Public MwinWidth As Single
    'obtain the Mwin height at change share. IAL 029
    ' Menu control flag for EARTHQAKE & RECOVER OF INTER FACE
    'POSITION of SCHEME WINDOW
    Public LensDrawnFlag As Short
    Public LensDrawFlag As Short
    'Lens drawn with Sp command or Schemebunone cunked
    'MY LOCAL COMMON to contorool the DrawCall from the LDRAW
    Public AbeDrawG1Flag As Short
    'CONTROL MAYLOCAL COMMON
    Public AbeDrawG2Flag As Short
    Public TSA3 As Double
    'temp values surf. abe. calc.
    Public SA3 As Double
    Public TCMA3 As Double
    Public CMA3 As Double
    Public Tast3 As Double
    Public AST3 As Double
    Public TDIS3 As Double
    Public DIS3 As Double
    Public TPTZ3 As Double
    Public PTZ3 As Double
    'obby number for drawing OPD and RMS variation
    Public PLObjNbr As Short
    'axl ray nbr  satisfy hrotunity condition
    Public PLAxRayNbr As Short
    Public PLAstZ As Double
#End Region

#Region "ADDED FOR SURF ABERRATION EVALUATION [SurfAbe]"
    Public RayYloV As Double
    Public RayYupV As Double
    Public RayXloV As Double
    Public RayXupV As Double
    Public RayYNbrV As Short
    Public RayXNbrV As Short
    'present allowed ray ray height setting' ray coordibate distribution
    Public SAscaleV As Double
    Public ASTscaleV As Double
    Public DISscaleV As Double
    Public COLscaleV As Double      'PLG
    Public COMscaleV As Double      'PLG
    Public COMscaleVenter As Double      'PLG

#End Region

#Region "SPOT DIAGRAM AND OPD/PSF [SpdCalc0]"
    Public NFanField As Short
    'number of object points reffered by DIAGRAM or Abe.graph
    Public iwStart As Short
    Public iwEnd As Short
    Public SPDwaveNbr As Short
    Public DefocusY As Double
    Public DefocusZ As Double
    Public DefocusX As Double
    Public SpdPlotScale As Double
    Public PupilShift As Double  'Chief ray height from ex pupil to exit pupil
    Public PupilPosition As Double 'APERTURE position
    Public PupilRadius As Double 'Diameeter per 2 at exit pupil
    Public IAiryDisk As Short 'set dtrue when Airy disk is calculated for PSF
    'Set false when Vigset eval is done
    Public WvfRms As Double 'RMS WAVEFRONT ABERATION
    Public StrehlDefini As Double
    Public IntensityPatch As Double
    Public PatchHalfInt As Double
    Public PatchDel As Double 'patch half wdth and delta

    Public NfftGrid As Short
    Public NfftGrid2 As Short
    Public NfftGrid3 As Short
    Public NfftGrid4 As Short  '184
    Public NfftGrid2B As Short
    Public NimgGrid As Short
    Public NimgGrid2 As Short
    Public NpupilFFT As Short 'Grid biean is reduced from OPD  BY Bilinear , N point is iuynied from Ex Pupill
    Public NpupilSPD As Short 'Evaluated ray is extracted per NpupilFFT from the Pre-raytrace
    'points and SPDD® memory

    Public PointTemp(,) As Double 'Front Field Column no SPDX(iw, m, 1)=Field number
    Public PointSpreadTemp(,) As Double
    Public PointSpread(,) As Double
    Public FreePointSpread(,) As Double
    Public FFT2flag As Short
    Public TotalIntensity As Double
    Public FreeIntensity As Double

    Public AberrationFree As Short ' = 1: DEFAULT OPD = 0
    Public mFree As Integer
    Public nFree As Integer
    Public kkFree As Integer

    'FOR N, M, and Function trace
    Public DMTF(,) As Double
    Public DMTF0(,) As Double
    Public DMTFcos(,) As Double
    Public DMTFsin(,) As Double
    Public DMTFcosT(,) As Double
    Public DMTFsinT(,) As Double
    Public DPTF(,) As Double

#End Region

    'added for MTF craculation  With or without obj inversion
    Public AspgControlOption As Short   'determines the amount of memory array elements to save the data
    'for MTF, ABERRATION DIAGRAM, or counter plot
    Public iSymmmetry As Short

#Region "POINT SRREAD DISTRIBUTION FUNCTION [Pgrid]"
    'Approximative symmetry Y-Direction (Set 1) o N-direction(Set-1) [AspgControlOption ]
    'Approximative symmetry X-Direction (Set 2)  [iSymmmetry ]
    Public CurrentFOBx As Double
    Public CurrentFOBy As Double
    Public CurrentFOBz As Double
    Public CurrentREFx As Double
    Public CurrentREFy As Double
    Public CurrentREFz As Double
    Public MTFswitch As Double

#Region "MODULATION TRANSFER FUNCTION MTF [Mtfwc0]"
    '0=Vtype & Ctype 1=Wthpok‚
    'Although MTFswitch is diclared as double, inputed data takes only integer value
    Public MTFfrqMax As Double
    Public MTFfrqInterval As Double
    Public MTFstepNbr As Short
    'value lind mtf frequ therve freqstepValue of MTFfrqStepNbr
    Public CutOffFrq As Double
    Public CutOffFrqDel As Double
    Public iWaveCutOff As Short
    Public iEntryDialog As Short
    'reference 6 cutoff of each wawelength
    Public iEntrySurf As Short
#End Region

    'Sub Dialg3 is painted at monu click
#Region "First order Data  [Fodcalc]"
    Public SysApertureSpec As Short
    'There output value, updated at ChiefRay Traceing
    Public SysFieldSpec As Short

    Public SAY1 As Double
    Public SAY0 As Double
    'to determine setting valriable
    Public ImgNA As Double
    Public RealSAY0 As Double
    Public ObjNA As Double
    'setting variabl
    Public FNBY As Double
    Public SCY1 As Double
    Public SCY0 As Double
    Public ImgHT As Double
    Public FANG As Double
    Public SysObj As Double
    Public SysMag As Double
    Public SysBack As Double
    Public SysFnp As Double
    Public SysSnp As Double
    Public ASTOP As Short
    '1=by MARGIANl RAY TRACE  2 =by NA
    Public EntPupil As Double
    Public ExtPupil As Double
    Public SysEFL As Double
    Public SysExr As Double
    'distance from the image plane to exit ray vertical-pele-object
    'Temporal value for first order data calculation

    Public EntPupilTemp As Double
    Public AstopTemp As Short

#Region "WORKING DATA for SYSTEM ,MINIMUM RING BUNDLE depiction range for MAIN GRAPH WINDOW [Dialog4]"
    'value temporarily kept for real NA calculation in real NA calculation usedwithin RealNAImg
    Public tempSysApertureSpec As Short
    'default is 0 which indicate EPD is used as SAY1
    Public tempSysFieldSpec As Short
    Public tempSAY1 As Double
    Public tempSAY0 As Double 'FCAL instruction
    Public tempImgNA As Double 'final ray output
    Public tempObjNA As Double 'when given in cal.
    Public tempFNBY As Double 'reset to zero ay SHRINKING
    Public tempSCY1 As Double 'EXPANTION and MENU DRAW
    Public tempSCY0 As Double
    Public tempImgHT As Double
    'used IN  FCAL and ChiefraY calculation
    Public tempFANG As Double
    Public tempSysObj As Double 'AST value &
    Public tempSysMag As Double  'FANG HT are updateded by field
    Public tempSysBack As Double 'calculateed by sub chiefray
    Public tempSysFnp As Double
    Public tempSysSnp As Double
    Public tempASTOP As Short
    Public tempEntPupil As Double
    Public tempExtPupil As Double

    'work
#End Region
    Public RayInterFace As Short
    Public tempRayInterFace As Short

    Public ITCEN As Short
    'exist ray calculation method   1= MARGIONAl RAY INTERSEXT
    Public EvalMode As Short
    Public ICENT As Short  'for paraxial angle calc in ComChiefPop
    'temp cupy of EvalMode 1=from axial to other object
    ' Step budget and tolerance (lens units) of the stop searches RAYCENstop, RAYsagittal and RayStop.
    Public NCENT As Short = 100
    Public CENEPS As Double = 0.000001
    Public REFSES As Double
    Public CENINC As Double
    Public EFA As Double
    'ray imageplace error to sphere image plac
    Public TFS As Double
    Public SFS As Double
    Public yIMG As Double
    Public xIMG As Double
    Public TFSSFS As Short
    'variable used within DiaglZP
    Public OPDcalFlag As Short
    'fundamental data calculations postp ones
    Public IRefSphereImgPos As Short

    Public DIST As Double ' CTYP=0 :DISTANCHE FROM image plale TO REFERENCE SPHERE
    'ray imageplace error to sphere image plac
    'CTYP=0 :DISTANCHE FROM image plale TO REFERENCE SPHERE
    'ICEN sometimes reserted to 0 inside chirf ray

    Public IncidentTelecen As Short    'TBTY traccing object is given
    'skogven clear xen ray calculation
    Public NpupilDev As Integer    'number of sampling poir: 32
    'per radious for OPD calculation usedwithin Img sefrdhing
    Public EntPupilScale As Double     'chief ray of each wavelengths intersects
    'the same output image pont

    Public ISolvePAY As Short
    'SOLVE FLAG to control the SolveNAFAN Sub call
#Region "CURRENT RAY DATA on NAFAN [RayGet0]"
    Public RayObjYtemp As Double
    Public RayObjXtemp As Double
    Public PlaneX1Up As Double
    Public PlaneY1Up As Double  'Escape condition reay
    Public PlaneZ1Up As Double 'Plane1 imt PLA: P1
    Public PlaneX1Lo As Double 'z position
    Public PlaneY1Lo As Double 'PlaneXcemp is onputed for digree ray aining
    Public PlaneZ1Lo As Double 'in the NAFAN background when degree aiming is done
    Public PlaneX1Ct As Double  'x component of yb and zb derivative
    Public PlaneY1Ct As Double 'PACK
    Public PlaneZ1Ct As Double
    Public PlaneXeUp As Double 'Plane esubstitute for Image Plane IPL as P on Plane xy at Target z = zTar
    Public PlaneYeUp As Double
    Public PlaneZeUp As Double
    Public PlaneXeLo As Double 'z component of yb and zb derivative
    Public PlaneYeLo As Double
    Public PlaneZeLo As Double
    Public PlaneXeCt As Double
    Public PlaneYeCt As Double
    Public PlaneZeCt As Double

#End Region '============================================================================'
#End Region
#End Region

#Region "Routine Global Data to share with COMMON Module Routines  [ComAbeX]"

#Region "  Pickup parameters   [iPickuX]"
    Public CoefXa As Double
    Public CoefYa As Double
    Public CoefYb As Double   'Y-Y+Direction image positin parameter
    Public CoefXb As Double

#End Region '============================================================================'
#Region " Setting ray parameters [ComCenterEX Chief ray Parameters[ComChiefQA] "
    Public ChiefYa As Double   'chif ray position
    Public ChiefYb As Double
    Public ArbitYa As Double 'orbit ray position
    Public ArbitYb As Double
    Public ArbitXa As Double
    Public ArbitXb As Double
    Public SphereImY As Double  'current chirf ray/sphere intercept
    Public SphereImR As Double  'current chirf ray/sphere interrcept
    Public SphereLX As Double
    Public SphereEX As Double  'pupil magical entranc pupill
    Public SphereFX As Double  'Front focal point
    Public SphereEx0 As Double 'magiceal ex

    Public SaveObjY As Double 'central objec Y position save at start up wind eraced by
    Public SaveObiX As Double 'Common Block Setup.frm =x
    Public SaveObjZ As Double 'cofusion of X && Z depth of obj and defoces  = z

    Public OPLttl As Double
    Public OPLchief As Double
    Public OPLarbit As Double
    Public OPDval As Double
#End Region
#End Region '============================================================================'

#Region "  Lens setup sheet and Jenses coff  "
    Public DrawObjNbrMax As Short 'lens skeslch
    Public DrawObjNbrV As Short = 5 'load group data computed fron generalisedd abe.
    Public DrawZoomFactor As Double = 0.2
    Public DrawMoveFactor As Double = 0.1
    Public DrawScaleFactor As Double = 1.0#  'MnuZoomOut.Click   'MnuZoomIn.Click

    Public LenScaX As Double    'units of setting sheet  lens length from rt to lft end
    Public LenSca As Double
    Public LenScaY As Double ' for lens scal for efl and image ht
    Public LenScaOrigin As Double
    Public LenScaSave As Double

    Public LenStaSurf As Short          'lens draw start surf
    Public LenEndSurf As Short          'lens draw end surf
    Public LenBeforeU As Double         'lendraw  control buffer area befor lens start 
    Public LenAfterU As Double          'lendraw  control buffer area after lens  
    Public LenBeforeUsaved As Double
    Public LenAfterUsaved As Double

    Public LenBefore As Double
    Public LenAfter As Double
    Public LenEPplot As Short
    Public LenRayPlot As Short = 1
    Public LenDummyPlot As Short
    Public PlotSingleRayFlag As Short
#End Region

    Public ClapWork As Double

    'Sign of refractive index after AIR and REFL surfaces, and display on the lens sheet
    Public Sub RnReform()
        Dim iw, isurf As Short
        Dim RnValue As Double
        For isurf = 1 To DEFINI.Msurf - 1
            If DEFINI.GLname(isurf) = "AIR" Then
                If DEFINI.Rn(isurf - 1, 1) >= 0.0# Then
                    For iw = 1 To DEFINI.Nwave
                        DEFINI.Rn(isurf, iw) = 1.0#
                    Next iw
                Else
                    For iw = 1 To DEFINI.Nwave
                        DEFINI.Rn(isurf, iw) = -1.0#
                    Next iw
                End If
            ElseIf DEFINI.GLname(isurf) = "REFL" Then
                If DEFINI.Rn(isurf - 1, 1) >= 0.0# Then
                    For iw = 1 To DEFINI.Nwave
                        DEFINI.Rn(isurf, iw) = -DEFINI.Rn(isurf - 1, iw)
                    Next iw
                Else
                    For iw = 1 To DEFINI.Nwave
                        DEFINI.Rn(isurf, iw) = -DEFINI.Rn(isurf - 1, iw)
                    Next iw
                End If
            Else
                If DEFINI.Rn(isurf - 1, 1) >= 0.0# Then
                    For iw = 1 To DEFINI.Nwave
                        DEFINI.Rn(isurf, iw) = Math.Abs(DEFINI.Rn(isurf, iw))
                    Next iw
                Else
                    For iw = 1 To DEFINI.Nwave
                        DEFINI.Rn(isurf, iw) = -Math.Abs(DEFINI.Rn(isurf, iw))
                    Next iw
                End If
            End If
            For iw = 1 To DEFINI.Nwave
                RnValue = DEFINI.Rn(isurf, iw)
                My.Forms.MIVIRO.Lens.Rows(isurf).Cells(5 + iw).Value = DEFINI.LenDot6format(RnValue)
                My.Forms.MIVIRO.Lens.Rows(isurf).Cells(5 + iw).Value = DEFINI.LenDot6format(RnValue)
            Next iw
        Next isurf
    End Sub

    'Refractive index at Xwave from three given wavelength/index pairs (Conrady formula)
    Public Function ConradyIndex(ByRef wv1 As Double, ByRef wv2 As Double, ByRef wv3 As Double,
                                 ByRef un1 As Double, ByRef un2 As Double, ByRef un3 As Double,
                                 ByRef Xwave As Double) As Double
        If un1 <= 0.0# Or un2 <= 0.0# Or un3 <= 0.0# Then
            If Language = "ENG" Then
                MsgBox("Refractive Index must be positive value.", MsgBoxStyle.OkOnly)
            Else
                MsgBox("屈折率に負値が指定されました", MsgBoxStyle.OkOnly)
            End If
        ElseIf un1 = un2 Or un2 = un3 Or un3 = un1 Then
            If Language = "ENG" Then
                MsgBox("Same refractive index value for different wavelength.", MsgBoxStyle.OkOnly)
            Else
                MsgBox("異なる波長に同じ屈折率が指定されました", MsgBoxStyle.OkOnly)
            End If
        Else
            OptimizeCom.Waved = wv1
            OptimizeCom.WaveF = wv2
            OptimizeCom.WaveC = wv3
            Dim wd As Single = OptimizeCom.Waved
            Dim wd35 As Single
            Dim wf As Single = OptimizeCom.WaveF
            Dim wf35 As Single
            Dim wc As Single = OptimizeCom.WaveC
            wd35 = wd ^ 3.5
            wf35 = wf ^ 3.5
            Dim wc35 As Single = wc ^ 3.5
            wd = 1.0# / wd
            wf = 1.0# / wf
            wc = 1.0# / wc
            wd35 = 1.0# / wd35
            wf35 = 1.0# / wf35
            wc35 = 1.0# / wc35
            Dim a11 As Single = wd35 * wf - wf35 * wd
            Dim a12 As Single = wf - wd
            Dim c1 As Single = wf * un1 - wd * un2
            Dim a21 As Single = wf35 * wc - wf * wc35
            Dim a22 As Single = wc - wf
            Dim c2 As Single = wc * un2 - wf * un3
            Dim coefB, coefC As Double
            Dim coefA As Double = (a21 * c1 - a11 * c2) / (a12 * a21 - a11 * a22)
            coefC = (c1 - a12 * coefA) / a11
            coefB = (un1 - wd35 * coefC - coefA) / wd
            Dim xInv As Double = Xwave
            Dim x35Inv As Double = xInv ^ 3.5
            xInv = 1.0# / xInv
            x35Inv = 1.0# / x35Inv
            ConradyIndex = coefA + xInv * coefB + x35Inv * coefC
        End If
    End Function

    'Abbe number of the surface medium
    Public Function Vabbe(ByVal isurf As Short) As Double
        If Not (DEFINI.Rn(isurf, 2) = DEFINI.Rn(isurf, 3)) Then
            Vabbe = (Math.Abs(DEFINI.Rn(isurf, 1)) - 1.0#) / (Math.Abs(DEFINI.Rn(isurf, 2)) - Math.Abs(DEFINI.Rn(isurf, 3)))
        End If
    End Function

End Module
