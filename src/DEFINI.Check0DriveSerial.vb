Option Strict Off
Option Explicit On

Partial Module DEFINI

    ''' <summary>
    ''' Validates the license for this machine and reports the outcome as a code. It returns 2 when
    ''' the license is accepted or the fixed release flag is set, 0 when iyuser.bin is missing or
    ''' unreadable, 1 when the stored drive code is empty, 3 when that code does not match drive C,
    ''' 4 when nosfi is missing and 5 when the nosfi checksum does not match. When DLLflag is 1
    ''' nothing is assigned. Along the way it fills the module's license globals (UserInfo1..3, the
    ''' date values, ProgType, MnuZm, Language).
    ''' </summary>
    Function Check0DriveSerial() As Object
        If DLLflag = 1 Then
            Exit Function
        End If
        ' A fixed flag value skips every file and drive check and returns 2 at once.
        If RelStageFlag = 777888 Then
            Check0DriveSerial = 2
            Exit Function
        End If

        Dim ProgTime As Object
        ProgTime = ""
        Dim lgen, hgen As Integer
        Dim Num1, Num2 As String
        Dim SerialCode As String
        Dim ProgTypeNos As String
        Dim strmsg As String
        Dim objFs, CheckDrv As Object
        Dim nosfi As Object
        Dim SerNo As Integer

        Dim NowUsr As Object
        Dim NowPrg As Object
        Dim NowBda As Object
        Dim NowTer As Object
        Dim NowIla As Object
        Dim NowIll As Object

        Dim FutPrg As Object
        Dim FutBda As Integer
        Dim FutIla As Integer

        'Check-sum data
        Dim CheckSum As Object
        Dim PastCoun As Object
        PastCoun = 0.0#

        ' Because hgen is below lgen, the factor (hgen - lgen + 1) is -933332, so Int(-933332 *
        ' Rnd + 999999) lies between 66667 and 999999. For Rnd = 0.5 it gives 533333, which is Hex
        ' 82355. Both bounds are five hex digits (1046B and F423F), so every drawn piece is five
        ' characters.
        hgen = 66666
        lgen = 999999

        Dim RetCode As Short

        Dim FSO As Object 'File System Object
        FSO = CreateObject("Scripting.FileSystemObject")
        Dim Dri As Object
        Dri = FSO.Drives
        RetCode = 0

        'Start of the check 0 key
        RetCode = 0
        Dim fn As Object
        If RetCode = 0 Then
            ' The license is always bound to drive C, whatever drive the program runs from.
            fn = "C"

            LicenseDrive = fn
            With FSO.GetDrive(fn)
                SerNo = .SerialNumber
                SerNo = Math.Abs(SerNo)
                ' The seed is 0.6 times the absolute drive serial (serial 1000 gives 600), so
                ' every code generated below depends on drive C.
                PastCoun = SerNo * 0.6
                Rnd(Pgene)
                Randomize(PastCoun)
                Num1 = Hex(Int((hgen - lgen + 1) * Rnd + lgen))
                Num2 = Hex(Int((hgen - lgen + 1) * Rnd + lgen))
                ' SerialCode is ten hex characters; it is compared with UserRandom from the file
                ' once the file has been read.
                SerialCode = Num1 & Num2
                Try
                    LicensePath = (My.Application.Info.DirectoryPath) & "\"
                    Dim filepath As String
                    filepath = LicensePath & "iyuser.bin"
                    ' A missing license file returns 0 before anything is opened.
                    If System.IO.File.Exists(filepath) = False Then
                        RetCode = 0
                        Check0DriveSerial = RetCode
                        Exit Function
                    End If

                    ' File number 75 serves both files in this function, so each path closes it
                    ' before it is reused.
                    FileOpen(75, filepath, OpenMode.Binary, OpenAccess.Read)
                    RetCode = 1

                    ' The reads must follow the order in which the file was written: user info,
                    ' first date offset, second user info, drive code, second date offset, third
                    ' user info, then the type code.
                    FileGetObject(75, UserInfo1)
                    FileGetObject(75, TermDates1)
                    ' Val takes the leading number of the stored string, so "30" adds 30 to
                    ' BaseDateV and an empty string adds 0; the term limit is built the same way
                    ' on top of the issue date.
                    IssueDateV = BaseDateV + Val(TermDates1)
                    FileGetObject(75, UserInfo2)
                    FileGetObject(75, UserRandom)
                    FileGetObject(75, TermDates2)
                    TermLimitV = IssueDateV + Val(TermDates2)
                    FileGetObject(75, UserInfo3)
                    FileGetObject(75, HostEther)

                    ' These snapshots are needed because Case 1 reads nosfi into the same globals
                    ' and overwrites them; the copies are later compared against nosfi and
                    ' restored.
                    NowUsr = UserInfo1
                    NowBda = TermDates1
                    FutBda = IssueDateV
                    NowPrg = UserInfo2
                    NowIla = UserRandom
                    NowIll = TermDates2
                    FutIla = TermLimitV
                    NowTer = UserInfo3
                    FutPrg = HostEther
                    ' The stored type code is kept as a string for the candidate tests below and
                    ' for the later comparison with ProgTypeNos.
                    ProgTypeRan = CStr(HostEther)


                    'Test to read if the file is corrupted
                    Rnd(Cgene)
                    ' The generator is reseeded from the same drive-derived value, and four draws
                    ' are discarded before the three candidate pairs are drawn.
                    Randomize(PastCoun)
                    Rnd()
                    Rnd()
                    Rnd()
                    Rnd()
                    Dim ST1, ST2 As String
                    Dim BXT1, BXT2 As String
                    Dim EBT1, EBT2 As String
                    ST1 = Hex(Int((hgen - lgen + 1) * Rnd + lgen))
                    ST2 = Hex(Int((hgen - lgen + 1) * Rnd + lgen))
                    BXT1 = Hex(Int((hgen - lgen + 1) * Rnd + lgen))
                    BXT2 = Hex(Int((hgen - lgen + 1) * Rnd + lgen))
                    EBT1 = Hex(Int((hgen - lgen + 1) * Rnd + lgen))
                    EBT2 = Hex(Int((hgen - lgen + 1) * Rnd + lgen))
                    ' These defaults remain if no candidate pair matches: ProgType empty, MnuZm 0
                    ' and Language JPN.
                    ProgType = ""
                    MnuZm = 0

                    'Language information
                    Language = "JPN"
                    ' Only the first matching pair decides the type, so the order of these tests
                    ' matters if two pairs ever coincide.
                    If ST1 + ST2 = ProgTypeRan Then
                        ProgType = "EX"
                        MnuZm = 1
                        Language = "JPN"
                    ElseIf BXT1 + BXT2 = ProgTypeRan Then ' Technical Data
                        ProgType = "BX"
                        MnuZm = 0
                        Language = "ENG"
                    ElseIf EBT1 + EBT2 = ProgTypeRan Then ' Work space
                        ProgType = "EB"
                        MnuZm = 1
                        Language = "ENG"
                    Else

                    End If

                    FileClose(75)
                Catch ex As Exception
                    ' Any exception while reading returns 0 after closing file 75.
                    RetCode = 0
                    Check0DriveSerial = RetCode
                    FileClose(75)
                    Exit Function
                End Try

                ' A drive code matching SerialCode records the serial and goes on to the nosfi
                ' check with RetCode 1. An empty drive code returns 1 at once without that check,
                ' and any other value returns 3.
                If UserRandom = SerialCode Then
                    USBserial = SerNo
                    RetCode = 1
                ElseIf UserRandom = "" Then
                    RetCode = 1

                    Check0DriveSerial = RetCode
                    Exit Function
                Else
                    RetCode = 3
                    Check0DriveSerial = RetCode
                    Exit Function

                End If


            End With
        End If


        '-----------------------------------
        Do
            ' The file system object is released on each pass of the loop.
            FSO = Nothing
            'Existance of the main branches
            Select Case RetCode
                Case 0
                    objFs = CreateObject("Scripting.FileSystemObject")

                    'Start of the code reading 0 key
                    CheckDrv = Math.Abs(objFs.GetDrive("C").SerialNumber)
                    ' Case 0 returns 0 without reading any file.
                    Check0DriveSerial = RetCode
                    Exit Function

                Case 1
                    nosfi = My.Application.Info.DirectoryPath & "\nosfi"
                    ' If nosfi is absent, the result is 4.
                    If Dir(nosfi, FileAttribute.Normal) <> "" Then

                        FileOpen(75, "nosfi", OpenMode.Binary, OpenAccess.Read)
                        'If the Id file is corrupted
                        Try
                            ' If the first read fails, the file is closed and deleted and the loop
                            ' runs Case 1 again. That pass re-tests existence and returns 4 if the
                            ' deletion removed the file.
                            FileGetObject(75, UserInfo1)
                        Catch ex As Exception
                            FileClose(75)
                            System.IO.File.Delete("nosfi")
                            RetCode = 1
                            Check0DriveSerial = RetCode
                            Continue Do

                        End Try
                        ' The remaining reads overwrite the globals with the nosfi copy; ProgTime
                        ' receives the stored checksum and ProgTypeNos the stored type code.
                        FileGetObject(75, TermDates1)
                        IssueDateV = BaseDateV + Val(TermDates1)
                        FileGetObject(75, UserInfo2)
                        FileGetObject(75, ProgTime)
                        FileGetObject(75, TermDates2)
                        TermLimitV = IssueDateV + Val(TermDates2)
                        FileGetObject(75, UserInfo3)
                        FileGetObject(75, ProgTypeNos)
                        FileClose(75)
                    Else
                        RetCode = 4
                        Check0DriveSerial = RetCode
                        Exit Function
                    End If

                    'checksum sequence

                    Rnd(Cgene)
                    ' The generator is reseeded as in the type test but with no discarded draws;
                    ' the four five-character pieces form a 20-character checksum.
                    Randomize(PastCoun)
                    Num1 = Hex(Int((hgen - lgen + 1) * Rnd + lgen))
                    Num2 = Hex(Int((hgen - lgen + 1) * Rnd + lgen))
                    Dim Num3, Num4 As String
                    Num3 = Hex(Int((hgen - lgen + 1) * Rnd + lgen))
                    Num4 = Hex(Int((hgen - lgen + 1) * Rnd + lgen))

                    CheckSum = Num1 & Num2 & Num3 & Num4

                    ' A mismatch leaves the loop and produces 5. A match clears strmsg, which then
                    ' collects the change notes.
                    If CheckSum = ProgTime Then
                        strmsg = ""
                    Else
                        Exit Do
                    End If

                    ' When the type codes agree, the result is 2. Each field where iyuser.bin
                    ' differs from nosfi is restored from the snapshot, with a note for the
                    ' visible fields; the two date-offset strings are restored silently.
                    If ProgTypeRan = ProgTypeNos Then
                        RetCode = 2
                        Check0DriveSerial = RetCode
                        If NowUsr <> UserInfo1 Then
                            UserInfo1 = NowUsr
                            If Language = "ENG" Then
                                strmsg = strmsg & vbCrLf & "User Name updated."
                            Else
                                strmsg = strmsg & vbCrLf & "ユーザ名が更新されました。"
                            End If
                        End If

                        If NowBda <> TermDates1 Then
                            TermDates1 = NowBda
                        End If

                        If FutBda <> IssueDateV Then
                            IssueDateV = FutBda
                            If Language = "ENG" Then
                                strmsg = strmsg & vbCrLf & "Issue Date updated."
                            Else
                                strmsg = strmsg & vbCrLf & "ライセンス発行日が更新されました。"
                            End If
                        End If
                        If NowPrg <> UserInfo2 Then
                            UserInfo2 = NowPrg
                            If Language = "ENG" Then
                                strmsg = strmsg & vbCrLf & "Affiliation updated."
                            Else
                                strmsg = strmsg & vbCrLf & "ユーザ属性が更新されました。"
                            End If
                        End If

                        If NowIll <> TermDates2 Then
                            TermDates2 = NowIll

                        End If

                        If FutIla <> TermLimitV Then
                            TermLimitV = FutIla
                            If Language = "ENG" Then
                                strmsg = strmsg & vbCrLf & "License Term updated."
                            Else
                                strmsg = strmsg & vbCrLf & "有効期限が更新されました。"
                            End If

                        End If
                        If NowTer <> UserInfo3 Then
                            UserInfo3 = NowTer
                            If Language = "ENG" Then
                                strmsg = strmsg & vbCrLf & "e-mail address updated."
                            Else
                                strmsg = strmsg & vbCrLf & "メールアドレスが更新されました。"
                            End If
                        End If
                        ' If any note was collected, nosfi is deleted, the notes are shown and
                        ' Case 1 runs again with RetCode 1; with no notes the function returns 2.
                        If strmsg <> "" Then

                            FileClose(75)
                            System.IO.File.Delete("nosfi")
                            RetCode = 1
                            Check0DriveSerial = RetCode
                            MsgBox(strmsg, MsgBoxStyle.OkOnly, AppName)
                            Continue Do
                        End If

                        Exit Function
                    Else
                        ' When the type codes differ, nosfi is deleted and the message always
                        ' begins with the license-type note. The fields are then restored as in
                        ' the branch above; after the message box the Select ends and the loop
                        ' runs Case 1 again.
                        FileClose(75)
                        System.IO.File.Delete("nosfi")
                        RetCode = 1
                        Check0DriveSerial = RetCode


                        If Language = "ENG" Then
                            strmsg = "License Type updated."
                        Else
                            strmsg = "ライセンス種別が更新されました。"
                        End If

                        If NowUsr <> UserInfo1 Then
                            UserInfo1 = NowUsr
                            If Language = "ENG" Then
                                strmsg = strmsg & vbCrLf & "User Name updated."
                            Else
                                strmsg = strmsg & vbCrLf & "ユーザ名が更新されました。"
                            End If
                        End If

                        If NowBda <> TermDates1 Then
                            TermDates1 = NowBda
                        End If

                        If FutBda <> IssueDateV Then
                            IssueDateV = FutBda
                            If Language = "ENG" Then
                                strmsg = strmsg & vbCrLf & "Issue Date updated."
                            Else
                                strmsg = strmsg & vbCrLf & "ライセンス発行日が更新されました。"
                            End If
                        End If
                        If NowPrg <> UserInfo2 Then
                            UserInfo2 = NowPrg
                            If Language = "ENG" Then
                                strmsg = strmsg & vbCrLf & "Affiliation updated."
                            Else
                                strmsg = strmsg & vbCrLf & "ユーザ属性が更新されました。"
                            End If
                        End If

                        If NowIll <> TermDates2 Then
                            TermDates2 = NowIll

                        End If

                        If FutIla <> TermLimitV Then
                            TermLimitV = FutIla
                            If Language = "ENG" Then
                                strmsg = strmsg & vbCrLf & "License Term updated."
                            Else
                                strmsg = strmsg & vbCrLf & "有効期限が更新されました。"
                            End If

                        End If
                        If NowTer <> UserInfo3 Then
                            UserInfo3 = NowTer
                            If Language = "ENG" Then
                                strmsg = strmsg & vbCrLf & "e-mail address updated."
                            Else
                                strmsg = strmsg & vbCrLf & "メールアドレスが更新されました。"
                            End If
                        End If

                        MsgBox(strmsg, MsgBoxStyle.OkOnly, AppName)

                    End If

                Case Else
                    Check0DriveSerial = RetCode
                    ' Any code other than 0 or 1 is returned unchanged.
                    Debug.WriteLine("Check0DriveSerial=", Check0DriveSerial)
                    Exit Function

            End Select
        Loop

        ' Only the checksum mismatch leaves the loop through Exit Do, so 5 marks that case.
        RetCode = 5
        Check0DriveSerial = RetCode

    End Function
End Module
