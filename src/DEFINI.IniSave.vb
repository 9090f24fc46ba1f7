' Writes the program's settings to Noss.nss as name/value lines through file number 60, taking
' values from module-level globals and from the main window MIVIRO. Most optional settings are
' written only when they differ from a default or are nonzero; the window geometry, the Out*
' coordinate pairs and the two iteration limits are always written. The file's Hidden attribute is
' cleared before writing and set again after closing. Any runtime error jumps to LocalError, which
' restores the cursor, closes file 60 and shows a message.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module DEFINI
    Sub IniSave()

        Dim i As Short
        Dim iobj As Object
        Dim j As String

        On Error GoTo LocalError
        ' A bare file name, so it resolves against the current working directory rather than the
        ' application folder.
        j = "Noss.nss"
        If IO.File.Exists(j) Then
            Dim iAttributes As IO.FileAttributes
            iAttributes = IO.File.GetAttributes(j)
            ' Only the Hidden bit is cleared; the other attributes the file already has are kept.
            iAttributes = iAttributes And (Not IO.FileAttributes.Hidden)
            IO.File.SetAttributes(j, iAttributes)
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Output mode truncates the file, so every save rewrites the whole settings list from
        ' scratch.
        FileOpen(60, "Noss.nss", OpenMode.Output)
        If DefaultDrive <> "" Then
            ' WriteLine puts the quoted key and its value on one line, separated by a comma.
            WriteLine(60, "DefaultDrive", DefaultDrive)
        End If
        ' The path is omitted when it is empty or equals the application's own directory.
        If DefaultPath <> "" And DefaultPath <> My.Application.Info.DirectoryPath Then
            WriteLine(60, "DefaultPath", DefaultPath)
        End If
        If DefaultPattern <> "*.txt" Then
            WriteLine(60, "DefaultPattern", DefaultPattern)
        End If
        If ZpOther Then WriteLine(60, "ZpOther", ZpOther)
        If LanguageU = 8 Then WriteLine(60, "LanguageU", 8)
        If LdrawOpt <> 0 Then WriteLine(60, "LdrawOpt", LdrawOpt)
        If AspPlotScale <> 0 Then
            iobj = AspPlotScale
            ' Rounds to a whole number, then "@@" right-aligns it in two characters, so 5 becomes
            ' " 5".
            iobj = VB6.Format(iobj, "#0")
            iobj = VB6.Format(iobj, "@@")
            WriteLine(60, "AspPlotScale", iobj)
        End If
        If AspFitSel <> 1 Then
            iobj = AspFitSel
            ' Zero-pads to four digits, then right-aligns in five, so 12 becomes "0012" and then "
            ' 0012".
            iobj = VB6.Format(iobj, "#0000")
            iobj = VB6.Format(iobj, "@@@@@")
            WriteLine(60, "AspFitSel", iobj)
        End If
        ' The globals are refreshed from the live window before each pair is written, so memory
        ' and file hold the same geometry.
        MwinTop = MIVIRO.Top
        WriteLine(60, "MIwinTop", MwinTop)
        MwinLeft = MIVIRO.Left
        WriteLine(60, "MIwinLeft", MwinLeft)
        MwinHeight = MIVIRO.Height
        WriteLine(60, "MIwinHeight", MwinHeight)
        MwinWidth = MIVIRO.Width
        WriteLine(60, "MIwinWidth", MwinWidth)
        MwinState = MIVIRO.WindowState
        WriteLine(60, "MIwinState", MwinState)
        WriteLine(60, "OutLX", OutLX)
        WriteLine(60, "OutLY", OutLY)
        WriteLine(60, "LdrawState", LdrawState)
        WriteLine(60, "LdrawWidthIni", LdrawWidthIni)
        WriteLine(60, "LdrawHeightIni", LdrawHeightIni)
        WriteLine(60, "OutPX", OutPX)
        WriteLine(60, "OutPY", OutPY)
        WriteLine(60, "OutQX", OutQX)
        WriteLine(60, "OutQY", OutQY)
        WriteLine(60, "OutGX", OutGX)
        WriteLine(60, "OutGY", OutGY)
        WriteLine(60, "OutLX", OutLX)
        WriteLine(60, "OutLY", OutLY)
        WriteLine(60, "OutGCX", OutGCX)
        WriteLine(60, "OutGCY", OutGCY)
        WriteLine(60, "OutLCX", OutLCX)
        WriteLine(60, "OutLCY", OutLCY)
        WriteLine(60, "OutPSX", OutPSX)
        WriteLine(60, "OutPSY", OutPSY)
        WriteLine(60, "OutCHX", OutCHX)
        WriteLine(60, "OutCHY", OutCHY)
        WriteLine(60, "OutTAX", OutTAX)
        WriteLine(60, "OutTAY", OutTAY)
        WriteLine(60, "OutHOX", OutHOX)
        WriteLine(60, "OutHOY", OutHOY)
        WriteLine(60, "OutZGX", OutZGX)
        WriteLine(60, "OutZGY", OutZGY)
        WriteLine(60, "OutPKX", OutPKX)
        WriteLine(60, "OutPKY", OutPKY)
        WriteLine(60, "OutSLX", OutSLX)
        WriteLine(60, "OutSLY", OutSLY)
        WriteLine(60, "OutLFX", OutLFX)
        WriteLine(60, "OutLFY", OutLFY)
        WriteLine(60, "OutNLX", OutNLX)
        WriteLine(60, "OutNLY", OutNLY)
        WriteLine(60, "OutNMX", OutNMX)
        WriteLine(60, "OutNMY", OutNMY)
        WriteLine(60, "OutELX", OutELX)
        WriteLine(60, "OutELY", OutELY)
        WriteLine(60, "OutVBX", OutVBX)
        WriteLine(60, "OutVBY", OutVBY)
        WriteLine(60, "OutOHX", OutOHX)
        WriteLine(60, "OutOHY", OutOHY)
        ' Flags are written only when nonzero or True, so an absent key stands for off.
        If DevelopMode Then WriteLine(60, "SKDevelop", DevelopMode)
        If DiffNote Then WriteLine(60, "DiffNote", DiffNote)
        If PsfSize Then WriteLine(60, "PsfSize", PsfSize)
        If DispDG Then WriteLine(60, "DispDG", DispDG)
        If DiffNote Then WriteLine(60, "DiffNote", DiffNote)
        If DispChiefOpd Then WriteLine(60, "DispChiefOpd", DispChiefOpd)
        If DispRefSPH Then WriteLine(60, "DispRefSPH", DispRefSPH)
        If MMtfClipFlag Then WriteLine(60, "MMtfClipFlag", MMtfClipFlag)
        If UserRefSPH Then WriteLine(60, "UserRefSPH", UserRefSPH)
        If DispBfPos Then WriteLine(60, "DispBfPos", DispBfPos)
        If VigEval Then WriteLine(60, "VigEval", VigEval)
        If AbbeEntryFlag Then WriteLine(60, "AbbeEntryFlag", AbbeEntryFlag)
        If LDhilight Then WriteLine(60, "LDhilight", LDhilight)
        If ObjMinus Then WriteLine(60, "ObjMinus", ObjMinus)
        If ChiefRayPlotFlag Then WriteLine(60, "LDchiefRay", ChiefRayPlotFlag)
        ' CLAP1Y is skipped at its default of 1.
        If CLAP1Y <> 1 Then WriteLine(60, "CLAP1Y", CLAP1Y)
        If CenEpsD Then WriteLine(60, "CenEpsD", CenEpsD)
        If GRMMTF Then WriteLine(60, "GRMMTF", GRMMTF)
        If DispRN Then WriteLine(60, "DispRN", DispRN)
        If DrawZoomFactor Then WriteLine(60, "DrawZoomFactor", DrawZoomFactor)
        If DrawMoveFactor Then WriteLine(60, "DrawMoveFactor", DrawMoveFactor)
        If GE_SolDist Then WriteLine(60, "GE_SolDist", GE_SolDist)
        ' Written only when positive and not 2.5, so both 2.5 and 0 leave the key out.
        If PVopdLimDefault <> 2.5 And PVopdLimDefault > 0 Then WriteLine(60, "PVopdLim", PVopdLimDefault)
        ' Assigning to the Short i converts the value; anything outside -32768 to 32767 raises an
        ' overflow that goes to LocalError.
        i = NM_ItMaxDefault : WriteLine(60, "NMItMax", i)
        i = LM_ItMaxDefault : WriteLine(60, "LMItMax", i)
        If MyCtlgFlg Then WriteLine(60, "MyCtlgFlg", MyCtlgFlg)
        FileClose(60) 'NOSSファイルのクローズ

        If IO.File.Exists(j) Then
            Dim iAttributes As IO.FileAttributes
            iAttributes = IO.File.GetAttributes(j)
            ' Or sets Hidden again without disturbing the other attributes.
            iAttributes = iAttributes Or IO.FileAttributes.Hidden
            IO.File.SetAttributes(j, iAttributes)
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default 'カーソルをデフォルトの形にする
        Exit Sub
LocalError:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default 'カーソルをデフォルトの形にする
        ' Closes file 60 so that a later save can open that file number again.
        FileClose(60)
        ' Error 76 is path not found, for example when the working directory no longer exists.
        If Err.Number = 76 Then
            MsgBox("パスが見つかりません。.nss", MsgBoxStyle.OkOnly, AppName)
        Else
            MsgBox("予期しないエラーが発生しました" & "--IniSave", MsgBoxStyle.OkOnly, AppName)
        End If
    End Sub
End Module
