' Reads and writes a user glass catalog text file in the application's Sav folder, and sets up the
' start of a skew ray trace. ReadMyGlassCtlg parses the file into the shared arrays GLnameC,
' GLnbrWave and GLindx, with GLcount as the entry count. SaveUserGlass merges refractive indices
' from lens surfaces whose glass name starts with "_" into those arrays. It then rewrites the file
' sorted by first-wavelength index, calls ReadMyGlassCtlg to reload it, and copies it to a .bak
' file. TSKEWstart fills row 0 of the shared Ray array with the starting point, angles and
' direction cosines of a ray from an object point.
Option Strict Off
Option Explicit On

Imports CheckDrive
Imports System.IO
Partial Module ComAnalysis
    ''' <summary>
    ''' Rebuilds the in-memory catalog from MyGlassCtlg, numbering entries from 1. The first line is
    ''' a header and is discarded, a blank line ends parsing, lines starting with "$" are comments,
    ''' and at most 200 entries are kept.
    ''' </summary>
    Public Sub ReadMyGlassCtlg()
        Dim CatData, IndexText, LocWave As String, pathString, pathString1, GlData, GlName As String, GlWave As Short, st As Object
        LocWave = ""
        IndexText = ""
        st = ""
        On Error GoTo ErrorHandler
        pathString = My.Application.Info.DirectoryPath & "\Sav\MyGlassCtlg"
        ' File number 8 is fixed, and any error jumps to ErrorHandler, which closes it.
        FileOpen(8, pathString, OpenMode.Input)

        GlData = LineInput(8) 'CommentLine
        ' Resetting the count makes a read replace the catalog in memory instead of appending to
        ' it.
        GLcount = 0
        Do Until EOF(8)
            GlData = LineInput(8)
            ' A blank line stops reading even if more glass lines follow it.
            If GlData = "" Then
                Exit Do
            End If
            GlName = Mid(GlData, 1, 1)
            If GlName = "$" Then GoTo LoopBack
            GLcount = GLcount + 1
            '//////////////////////////////////
            If GLcount > 200 Then
                ' The 201st entry is counted back out and reading stops, so the rest of the file
                ' is ignored.
                If Language = "ENG" Then
                    pathString1 = "The number of glasses in MyCatalog exceeds the limit(200)."
                    pathString1 = pathString1 & ControlChars.NewLine & _
                    "The glasses above the limit are ignored."
                Else
                    pathString1 = "硝材カタログの硝材数が上限(200)を超えています。"
                    pathString1 = pathString1 & ControlChars.NewLine & _
                    "上限を超えた硝材は無視されます。"
                End If
                MsgBox(pathString1, , AppName)
                GLcount = GLcount - 1
                Exit Do
            End If
            '///////////////////////////////
            TabToBlank(GlData, CatData)
            GlData = CatData
            RevPoland.s_pointer = 0
            nextString(GlData, IndexText)
            GLnameC(GLcount) = IndexText
            Call nextString(GlData, LocWave)
            GLnbrWave(GLcount) = Val(LocWave)
            ' All five slots are preset to 1.0, so unlisted or empty values stay 1.0. For example,
            ' "MYGL 3 1.5 1.51 1.52" gives indices 1.5, 1.51, 1.52, 1.0 and 1.0.
            For GlWave = 1 To 5
                GLindx(GLcount, GlWave) = 1.0#
            Next
            For GlWave = 1 To GLnbrWave(GLcount)
                Call nextString(GlData, st)
                If st <> "" Then GLindx(GLcount, GlWave) = Val(st)
            Next
LoopBack:
        Loop
        FileClose(8)
        Exit Sub

' Errors 53 and 76 are the VB runtime file-not-found and path-not-found codes. Other errors show
' their number, and GLcount keeps whatever was counted before the error.
ErrorHandler:
        FileClose(8)
        If Err().Number = 53 Then
            If Language = "ENG" Then
                MsgBox("File not found(ReadMyCatalog)", , AppName)
            Else
                MsgBox("ファイルが見つかりません。(ReadMyGlassCtlg)", , AppName)
            End If
        ElseIf Err().Number = 76 Then
            If Language = "ENG" Then
                MsgBox("Path not found(ReadMyCatalog)", , AppName)
            Else
                MsgBox("パスが見つかりません。(ReadMyGlassCtlg)", , AppName)
            End If
        Else
            If Language = "ENG" Then
                MsgBox("File Error " & Err().Number & "(ReadMyGlassCtlg)", , AppName)
            Else
                MsgBox("ファイルエラー " & Err().Number & "(ReadMyGlassCtlg)", , AppName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Refuses to run when no lens is open (EditOpen = 0) or when a cell edit is pending (EditOpen
    ''' = 1 with TempText not empty).
    ''' </summary>
    Public Sub SaveUserGlass()
        'To update registered data with calculation results
        Dim CmntBuf(5) As String
        Dim GlassAmount, GlIndex As Integer, AmtData As Integer
        Dim idx, nbrGL, addGL, Wx As Integer
        Dim pathString, pathString1, pathString2 As String
        Dim temp As Double
        Dim GlassArray() As Double, GlassTyp() As String, GlassPointer() As Integer
        If Language = "ENG" Then
            If EditOpen = 0 Then
                MsgBox("Lens data is not open.", , AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                pathString1 = "Before leaving spreadsheet cell, "
                pathString1 = pathString1 & ControlChars.NewLine & _
                    "press Enter-key to validate the input, or press Esc-key to cancel the input."
                MsgBox(pathString1, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        Else
            If EditOpen = 0 Then
                MsgBox("レンズデータが開かれていません。", , AppName)
                Exit Sub
            ElseIf EditOpen = 1 And TempText <> "" Then
                pathString1 = "データセルに入力中です。"
                pathString1 = pathString1 & ControlChars.NewLine & _
                              "Enterキーで入力完了するかEscキーで取り消してください｡ "
                MsgBox(pathString1, MsgBoxStyle.Critical, AppName)
                Exit Sub
            End If
        End If

        '//////////////////////////////////////////////////////////////////////
        If DLLflag = 0 Then
            ' DLLflag chooses the local Check2DriveSerial or the CheckDrive.Common one. A result
            ' below 2 ends the program, and one RelStageFlag value skips the date checks.
            ' Otherwise today must lie between IssueDateV and TermLimitV, both OLE Automation
            ' dates, or the program ends.
            AmtData = CInt(Check2DriveSerial())
        Else
            Dim cmn1 As New CheckDrive.Common
            AmtData = CInt(cmn1.Check2DriveSerial(RelStageFlag, Language, UserInfo1, UserInfo2, UserInfo3, TermDates1, TermDates2, UserRandom, HostEther, IssueDateV, TermLimitV, BaseDateV))
        End If
        If AmtData < 2 Then
            End
        ElseIf RelStageFlag = 777888 Then
            GoTo Continue1
        Else
            If DateTime.FromOADate(TermLimitV) < DateValue(CStr(Now)) Then
                If Language = "ENG" Then
                    MsgBox("Out of licensed term." & ControlChars.NewLine & " Program terminates.", , AppName)
                Else
                    MsgBox("ライセンスの有効期限が切れています。" & ControlChars.NewLine & _
                                    "プログラムを終了します。", , AppName)
                End If
                End
            ElseIf DateValue(CStr(Now)) < DateTime.FromOADate(IssueDateV) Then
                If Language = "ENG" Then
                    MsgBox("Out of licensed term." & ControlChars.NewLine & " Program terminates.", , AppName)
                Else
                    MsgBox("ライセンスの有効期限が切れています。" & ControlChars.NewLine & _
                                    "プログラムを終了します。", , AppName)
                End If
                End
            End If
        End If
Continue1:
        '//////////////////////////////////////////////////////////////////////

        nbrGL = GLcount
        ' Only surfaces 1 to Msurf-1 are scanned. AIR, REFL, surfaces with a nonzero PickCoef(idx,
        ' 3) and names starting "GLASS-" are skipped. Names starting "_" are matched against
        ' catalog names with the underscore removed.
        For idx = 1 To Msurf - 1
            If GLname(idx) = "AIR" Then
            ElseIf GLname(idx) = "REFL" Then
            ElseIf PickCoef(idx, 3) <> 0.0# Then
            ElseIf Mid(GLname(idx), 1, 6) = "GLASS-" Then
            ElseIf Mid(GLname(idx), 1, 1) = "_" Then
                ' addGL is -1 when no name matches and 0 when a match already has at least Nwave
                ' wavelengths, in which case that entry is left alone. A positive value is the
                ' first match with fewer wavelengths, which is then updated. A match with enough
                ' wavelengths does not stop the search.
                addGL = -1
                If GLcount > 0 Then
                    For GlIndex = 1 To GLcount
                        If Mid(GLname(idx), 2) = GLnameC(GlIndex) Then
                            If GLnbrWave(GlIndex) < Nwave Then
                                addGL = GlIndex
                                Exit For
                            Else
                                addGL = 0
                            End If
                        End If
                    Next
                End If
                If addGL = 0 Then GoTo Continue4
                ' An update sets the wavelength count to Nwave but copies all five Rn values
                ' whatever Nwave is.
                If addGL > 0 Then
                    'Update index of already registered glass
                    GLnbrWave(addGL) = Nwave
                    GLindx(addGL, 1) = Rn(idx, 1)
                    GLindx(addGL, 2) = Rn(idx, 2)
                    GLindx(addGL, 3) = Rn(idx, 3)
                    GLindx(addGL, 4) = Rn(idx, 4)
                    GLindx(addGL, 5) = Rn(idx, 5)
                    If Language = "ENG" Then
                        MsgBox("Updated registered data for " & GLname(idx))
                    Else
                        MsgBox("硝材" & GLname(idx) & "の登録データを更新しました")
                    End If
                    GoTo Continue4
                End If
                ' When the catalog already holds 200 entries, a new glass is skipped without a
                ' message.
                If GLcount >= 200 Then GoTo Continue4
                'Add glass which is not registered
                GLcount = GLcount + 1
                GLnameC(GLcount) = Mid(GLname(idx), 2)
                GLnbrWave(GLcount) = Nwave
                GLindx(GLcount, 1) = Rn(idx, 1)
                GLindx(GLcount, 2) = Rn(idx, 2)
                GLindx(GLcount, 3) = Rn(idx, 3)
                GLindx(GLcount, 4) = Rn(idx, 4)
                GLindx(GLcount, 5) = Rn(idx, 5)
                If Language = "ENG" Then
                    MsgBox("Added " & GLname(idx) & " to MyCatalog.")
                Else
                    MsgBox("硝材" & GLname(idx) & "を追加登録しました")
                End If
            End If
Continue4:
        Next idx
        '///////////////////////////////////////////////////
        If Language = "ENG" Then
            ' This compares only the count saved before the merge, so it also appears when
            ' existing entries were updated but none were added.
            If GLcount <= nbrGL Then MsgBox("No data updated.")
        Else
            If GLcount <= nbrGL Then MsgBox("硝材の追加登録はありません。")
        End If
        ' Array.Sort orders the keys ascending and moves GlassPointer in step, so entries are
        ' written in ascending order of their first index. Slot 0 holds a zero key as a
        ' placeholder. For example, keys [0, 1.7, 1.5] with pointers [0, 1, 2] sort to pointers
        ' [0, 2, 1], so entry 2 is written first.
        If GLcount >= 1 Then GlassAmount = GLcount Else GlassAmount = 0
        ReDim GlassArray(GlassAmount), GlassPointer(GlassAmount), GlassTyp(GlassAmount)
        If GLcount > 1 Then
            GlassArray(0) = 0.0#
            For GlIndex = 1 To GlassAmount
                GlassArray(GlIndex) = GLindx(GlIndex, 1)
                GlassPointer(GlIndex) = GlIndex
            Next
            Array.Sort(GlassArray, GlassPointer)
        ElseIf GLcount = 1 Then
            GlassArray(0) = 0.0#
            GlassArray(1) = GLindx(idx, 1)
            GlassPointer(1) = 1
        End If

        If Language = "ENG" Then
            pathString = My.Application.Info.DirectoryPath & "\Sav\"
            ' Output mode overwrites the catalog. The fixed first line is what the reader
            ' discards, and lines starting with "$" are skipped as comments; both languages write
            ' the same structure.
            FileOpen(6, pathString & "MyGlassCtlg", OpenMode.Output)
            '1234567890123456789012345678901234567890123345678901234567890123456789
            pathString1 = "VER 330(Fixed line）"
            PrintLine(6, pathString1)
            pathString1 = "$User Private Glass    (Line beginning with $ indicates comment. Multiple comment lines are possible.）"
            PrintLine(6, pathString1)
            pathString1 = "$Each glass data line includes Glass Name, Nbr of Wavelengths, and Refractive index data separated by space."
            PrintLine(6, pathString1)
        Else
            pathString = My.Application.Info.DirectoryPath & "\Sav\"
            FileOpen(6, pathString & "MyGlassCtlg", OpenMode.Output)
            '1234567890123456789012345678901234567890123456789012345678901
            pathString1 = "VER 330(この行は固定）"
            PrintLine(6, pathString1)
            pathString1 = "$User Private Glass    ($で始まる行はコメント、複数可）"
            PrintLine(6, pathString1)
            pathString1 = "$以下の硝材データの各行では、硝材名、波長数、波長数分の屈折率を空白で区切って指定してください。"
            PrintLine(6, pathString1)
        End If
        'Write glass indices
        If GlassAmount > 0 Then
            For idx = 1 To GlassAmount
                ' GlassPointer maps a sorted position to a catalog entry, so names, counts and
                ' indices all come from the same entry.
                GlIndex = GlassPointer(idx)
                temp = GLindx(GlIndex, 1)
                ' The first index decides the format for the whole glass: magnitude at least 1000
                ' or below 0.001 uses 7-decimal scientific notation, otherwise fixed 7 decimals.
                ' For example, 1.5168 becomes "1.5168000".
                If Math.Abs(temp) >= 1000.0# Or Math.Abs(temp) < 0.001 Then
                    For Wx = 1 To GLnbrWave(GlIndex)
                        CmntBuf(Wx) = GLindx(GlIndex, Wx).ToString("0.0000000E+00")
                    Next Wx
                Else
                    For Wx = 1 To GLnbrWave(GlIndex)
                        CmntBuf(Wx) = GLindx(GlIndex, Wx).ToString("0.0000000")
                    Next Wx
                End If
                '1234567890234567890234567890234567890234567890234567890234567890123456789
                pathString2 = LSet(GLnameC(GlIndex), 15) & "  " & RSet((GLnbrWave(GlIndex)).ToString("0"), 5)
                ' The line has the name padded or truncated to 15 characters, two spaces, then the
                ' count right-aligned in 5 characters. Each index follows right-aligned in 13
                ' characters, leaving blanks between fields for the reader to split on.
                For Wx = 1 To GLnbrWave(GlIndex)
                    pathString2 &= RSet(CmntBuf(Wx), 13)
                Next Wx
                PrintLine(6, pathString2)
            Next idx
        End If
        ' The file must be closed before ReadMyGlassCtlg reopens it. Reloading makes memory match
        ' what was written, including truncated names. File.Copy with True overwrites any older
        ' .bak file.
        FileClose(6)
        'Read MyGlassCtlg and update (GLcount, GLname, GLindx)
        ReadMyGlassCtlg()

        'Backup MyGlassCtlg
        System.IO.File.Copy(pathString & "MyGlassCtlg", pathString & "MyGlassCtlg.bak", True)
    End Sub

    '-------------------------------------------------
    Public Sub TSKEWstart(ByRef IW As Object, ByRef FY As Object, ByRef FX As Object, ByRef FZ As Object, _
                          ByRef Yr As Object, ByRef Xr As Object, ByRef PrinFlag As Object)
        'This routine traces skew ray for a given ray vector at object space(V13)
        Dim PAI As Double
        Dim L, n, Nx, Ny, Nz As Double
        Dim Xs, Ys, Zs, Vx, Vy As Double, I As Short
        Dim AngX, AngY As Double
        Dim PrtFlag As Short
        Dim SagValue As Double
        'Initial parameters
        PAI = PAIU
        PrtFlag = PrinFlag
        IERRAY(1) = 0
        IERRAY(2) = 0
        Ny = FY
        Nx = FX
        Nz = FZ
        Ys = Yr
        Xs = Xr
        ' With ASTOP = 0 the target lies on surface 1, and its Z comes from SAGZ. If SAGZ reports
        ' an undefined sag, the method leaves Ray untouched only when PrtFlag is nonzero;
        ' otherwise it goes on with SagValue.
        If ASTOP = 0 Then
            'Get Sag value/direction for the given coordinate (Xs,Ys)
            Call SAGZ(1, Ys, Xs, SagValue, I)
            If PrtFlag <> 0 And I <> 0 Then
                If Language = "ENG" Then
                    MsgBox("Ray intersects to the point at 1st surface where Sag value is not defined.")
                Else
                    MsgBox("光線が第1面の定義不能な座標に入射しようとしています。")
                End If
                Exit Sub
            End If
            Zs = SagValue
        Else
            Zs = 0.0#
        End If
        If ASTOP = 0 Then
            ' The direction runs from the object point (Nx, Ny) to the target, with axial length
            ' Th(0)+Zs (or Th(0)+EntPupil); Nz is not used. Giving n the sign of the axial length
            ' keeps L nonnegative. For example, with target Ys = 10 and axial length 100, n is
            ' 100.499, Vy is 0.0995, L is 0.995 and AngX is 5.71 degrees.
            n = Math.Sqrt((Xs - Nx) ^ 2 + (Ys - Ny) ^ 2 + (Th(0) + Zs) ^ 2)
            If Th(0) + Zs < 0.0# Then n = -n
            Vx = (Xs - Nx) / n
            Vy = (Ys - Ny) / n
            L = (Th(0) + Zs) / n
        Else
            n = Math.Sqrt((Xs - Nx) ^ 2 + (Ys - Ny) ^ 2 + (Th(0) + EntPupil) ^ 2)
            If Th(0) + EntPupil < 0.0# Then n = -n
            Vx = (Xs - Nx) / n
            Vy = (Ys - Ny) / n
            L = (Th(0) + EntPupil) / n
        End If
        AngY = Math.Atan(Vx / L) * 180.0# / PAI
        AngX = Math.Atan(Vy / L) * 180.0# / PAI
        If L < 0.0# Then
            If Vx >= 0.0# Then AngY = AngY + 180.0#
            If Vx < 0.0# Then AngY = AngY - 180.0#
            If Vy >= 0.0# Then AngX = AngX + 180.0#
            If Vy < 0.0# Then AngX = AngX - 180.0#
        End If
        ' Row 0 of Ray holds the start y, x, z, then angles in degrees in columns 4 and 5. Columns
        ' 7 and 8 both get the angle from the axis, column 9 the radial height of the object
        ' point, and columns 10 to 12 the direction cosines; column 6 is not set.
        Ray(0, 1) = Ny
        Ray(0, 2) = Nx
        Ray(0, 3) = Nz
        Ray(0, 4) = AngX  'Sagの1次近似の影響を除く
        Ray(0, 5) = AngY
        Ray(0, 7) = ArcCos(L) * 180 / PAI
        Ray(0, 8) = ArcCos(L) * 180 / PAI
        Ray(0, 9) = Math.Sqrt(Ny * Ny + Nx * Nx)
        Ray(0, 10) = Vy
        Ray(0, 11) = Vx
        Ray(0, 12) = L
    End Sub

End Module
