Option Strict Off
Option Explicit On
Partial Module DEFINI
    ''' <summary>
    ''' Gives the start values to the globals that nothing else sets, then reads back Noss.nss, the
    ''' "Key",value pairs IniSave writes to the current folder, into the same globals. A key that is
    ''' not in the file, or no file at all, leaves the value as it is. NewLensData calls it again.
    ''' </summary>
    Sub IniSet()
        Dim Key As String
        Dim V As Object

        ' Result files (SpdData.txt, OpdData.txt, graph images) go to the Sav folder beside the program.
        SavePath = My.Application.Info.DirectoryPath & "\Sav"
        ' An object distance of 1E+08 or more is at infinity, as Rout, RoutG and ZoomPosTan4M test Th(0).
        FinInf = 100000000.0# : FinInfStr = "1.0E+08"
        ThMax = 1000000.0# : ThMaxStr = "1.0E+06"
        LensLoLimNbr = 1
        ' DataMemory and MoveMemory hold rows 1 to 1001; Tansaku reports MaxMoveStepNbr - 1.
        LimDataMemory = 1000 : MaxMoveStepNbr = 1001
        DrawObjNbrMax = 10      ' DrawObjYV(10)
        RayRefMaxkai = 100
        ' Bounds of a glass variable: refractive index N1 and Abbe number NV.
        RNmin = 1.4 : RNmax = 2.2 : NVmin = 15.0# : NVmax = 100.0#
        LrowHeight = 24         ' the lens grid's row template height
        DefaultPattern = "*.txt" ' the pattern IniSave does not store
        HyoujiWidth = 700 : HyoujiHeight = 500   ' the result table's first size; Hyouji keeps the user's size after

        If Not IO.File.Exists("Noss.nss") Then Exit Sub
        On Error GoTo LocalError
        FileOpen(60, "Noss.nss", OpenMode.Input)
        Do Until EOF(60)
            Input(60, Key)
            Input(60, V)
            Select Case Key
                Case "DefaultDrive" : DefaultDrive = V
                Case "DefaultPath" : DefaultPath = V
                Case "DefaultPattern" : DefaultPattern = V
                Case "ZpOther" : ZpOther = V
                Case "LanguageU" : LanguageU = V
                Case "LdrawOpt" : LdrawOpt = V
                Case "AspPlotScale" : AspPlotScale = V
                Case "AspFitSel" : AspFitSel = V
                Case "MIwinTop" : MwinTop = V
                Case "MIwinLeft" : MwinLeft = V
                Case "MIwinHeight" : MwinHeight = V
                Case "MIwinWidth" : MwinWidth = V
                Case "MIwinState" : MwinState = V
                Case "LdrawState" : LdrawState = V
                Case "LdrawWidthIni" : LdrawWidthIni = V
                Case "LdrawHeightIni" : LdrawHeightIni = V
                Case "OutPX" : OutPX = V
                Case "OutPY" : OutPY = V
                Case "OutQX" : OutQX = V
                Case "OutQY" : OutQY = V
                Case "OutGX" : OutGX = V
                Case "OutGY" : OutGY = V
                Case "OutLX" : OutLX = V
                Case "OutLY" : OutLY = V
                Case "OutGCX" : OutGCX = V
                Case "OutGCY" : OutGCY = V
                Case "OutLCX" : OutLCX = V
                Case "OutLCY" : OutLCY = V
                Case "OutPSX" : OutPSX = V
                Case "OutPSY" : OutPSY = V
                Case "OutCHX" : OutCHX = V
                Case "OutCHY" : OutCHY = V
                Case "OutTAX" : OutTAX = V
                Case "OutTAY" : OutTAY = V
                Case "OutHOX" : OutHOX = V
                Case "OutHOY" : OutHOY = V
                Case "OutZGX" : OutZGX = V
                Case "OutZGY" : OutZGY = V
                Case "OutPKX" : OutPKX = V
                Case "OutPKY" : OutPKY = V
                Case "OutSLX" : OutSLX = V
                Case "OutSLY" : OutSLY = V
                Case "OutLFX" : OutLFX = V
                Case "OutLFY" : OutLFY = V
                Case "OutNLX" : OutNLX = V
                Case "OutNLY" : OutNLY = V
                Case "OutNMX" : OutNMX = V
                Case "OutNMY" : OutNMY = V
                Case "OutELX" : OutELX = V
                Case "OutELY" : OutELY = V
                Case "OutVBX" : OutVBX = V
                Case "OutVBY" : OutVBY = V
                Case "OutOHX" : OutOHX = V
                Case "OutOHY" : OutOHY = V
                Case "SKDevelop" : DevelopMode = V
                Case "DiffNote" : DiffNote = V
                Case "PsfSize" : PsfSize = V
                Case "DispDG" : DispDG = V
                Case "DispChiefOpd" : DispChiefOpd = V
                Case "DispRefSPH" : DispRefSPH = V
                Case "MMtfClipFlag" : MMtfClipFlag = V
                Case "UserRefSPH" : UserRefSPH = V
                Case "DispBfPos" : DispBfPos = V
                Case "VigEval" : VigEval = V
                Case "AbbeEntryFlag" : AbbeEntryFlag = V
                Case "LDhilight" : LDhilight = V
                Case "ObjMinus" : ObjMinus = V
                Case "LDchiefRay" : ChiefRayPlotFlag = V
                Case "CLAP1Y" : CLAP1Y = V
                Case "CenEpsD" : CenEpsD = V
                Case "GRMMTF" : GRMMTF = V
                Case "DispRN" : DispRN = V
                Case "DrawZoomFactor" : DrawZoomFactor = V
                Case "DrawMoveFactor" : DrawMoveFactor = V
                Case "GE_SolDist" : GE_SolDist = V
                Case "PVopdLim" : PVopdLimDefault = V
                Case "NMItMax" : NM_ItMaxDefault = V
                Case "LMItMax" : LM_ItMaxDefault = V
                Case "MyCtlgFlg" : MyCtlgFlg = V
            End Select
        Loop
        FileClose(60)
        ' A stored CenEpsD replaces the ray-aiming tolerance.
        If CenEpsD <> 0 Then CENEPS = CenEpsD
        Exit Sub
LocalError:
        FileClose(60)
        MsgBox("予期しないエラーが発生しました" & "--IniSet", MsgBoxStyle.OkOnly, AppName)
    End Sub

    ''' <summary>
    ''' Reads the monitor's screen size: ScrWidth, in twips, places the solve and pickup dialogs.
    ''' </summary>
    Sub Readmss()
        ScrWidth = VB6.PixelsToTwipsY(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width)
    End Sub
End Module
