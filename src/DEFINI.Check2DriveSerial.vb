Partial Module DEFINI

    '標準有効期間法採用の場合必要なパラメータ

    Function Check2DriveSerial() As Object
        ' When DLLflag is 1 the function exits before any assignment, so the caller receives
        ' Nothing, the default for an Object result.
        If DLLflag = 1 Then Exit Function
        If RelStageFlag = 777888 Then
            Check2DriveSerial = 2
            Exit Function
        End If
        ' Result codes used below are 2 for a passed check, 9999 in demo mode, 0 when the
        ' drive-derived number does not match the license file, and 1 when the second check fails.
        Dim LSerial As Integer = 0
        Dim LicenseNumber As String
        Dim UserSeed As Object = ""
        Check2DriveSerial = 2

        ' Check2DriveSerial was just set to 2, so this jump to ok1 is taken and the function
        ' returns 2 here.
        If Check2DriveSerial = 2 Then GoTo ok1

        'ＵＳＢキーのシリアルナンバーを取り出す
        'LSerialをキーナンバーとする
        Dim LHiLimit1 As Integer, LLowLimit1 As Integer
        LHiLimit1 = 66666
        LLowLimit1 = 999999
        If TrialFlag = 1 Then
            Check2DriveSerial = 2
            GoTo ok1
        End If
        If DemoFlag = 999 Then
            Check2DriveSerial = 9999
            GoTo ok1
        End If
        Dim FSO As Object
        Dim FDrv As Object
        Dim c As String
        Dim d As String
        Dim driveDIV As Int16
        Dim dr As Object
        FSO = CreateObject("Scripting.FileSystemObject")
        FDrv = FSO.Drives
        driveDIV = 0
        LicenseDrive = "C"
        dr = FSO.GetDrive(LicenseDrive)

        LSerial = dr.SerialNumber 'KEYのシリアル
        ' Math.Abs throws an OverflowException if the serial equals Integer.MinValue.
        LSerial = Math.Abs(LSerial)
        Dim LSeed
        ' A serial of 1000 gives a seed of 600.
        LSeed = LSerial * 0.6
        Rnd(Pgene)
        Randomize(LSeed)
        c = Hex(Int((LHiLimit1 - LLowLimit1 + 1) * Rnd() + LLowLimit1))
        d = Hex(Int((LHiLimit1 - LLowLimit1 + 1) * Rnd() + LLowLimit1))
        LicenseNumber = c & d


        LicensePath = LicenseDrive + ":\"
        Dim x2 As String
        x2 = LicensePath & "iyuser.bin"
        If LicenseDrive = "C" Then

            LicensePath = My.Application.Info.DirectoryPath + "\"

            x2 = LicensePath + "iyuser.bin"

        End If

        ' The FileGetObject calls must run in the same order the file was written, because each
        ' field is read in sequence from file number 75.
        FileOpen(75, x2, OpenMode.Binary, OpenAccess.Read)
        'ファイラ情報を読む、
        'ーーーーー
        'インストールマシン名

        FileGetObject(75, UserInfo1)   '　　組織会社名
        FileGetObject(75, TermDates1)  '　　使用期限日数
        ' Val returns 0 for non-numeric text, and CInt rounds the sum.
        IssueDateV = CInt(BaseDateV + Val(TermDates1))  'ライセンス発行日付

        'ーーーーー

        FileGetObject(75, UserInfo2)   　'　　バックアップ元ライセンスホルダー名

        FileGetObject(75, UserRandom)   ' 　ランダムシード値
        FileGetObject(75, TermDates2)    '   使用期限平文
        TermLimitV = CInt(IssueDateV + Val(TermDates2))  '使用期限ライセンス上の日付
        'ーーーーー
        FileGetObject(75, UserInfo3)    ' 製品シリアル

        FileClose(75)

        If UserRandom = LicenseNumber Then
            USBserial = LSerial
            driveDIV = 1
        End If
        FSO = Nothing


        'ライセンスファイルのチェック
        If driveDIV = 0 Then
            'ドライブ１も認証されない場合
            If Language = "ENG" Then
                MsgBox("None of effective user infomation." & vbCrLf &
            "Program terminates.", , AppName)
            Else
                MsgBox("正しいユーザ情報がありません" & vbCrLf &
            "実行を終了します", , AppName)
            End If

            Check2DriveSerial = driveDIV
            Exit Function
        End If

        If driveDIV = 1 Then

            ' Dir is given a relative path, so it looks in the current directory, and it returns
            ' "" when the file does not exist.
            If Dir("nosfi") <> "" Then

                FileOpen(75, "nosfi", OpenMode.Binary, OpenAccess.Read)
                FileGetObject(75, UserInfo1)  'ユーザーインフォメーション１
                FileGetObject(75, TermDates1) 'ユーザーインフォメーション１　日付
                IssueDateV = CInt(BaseDateV + Val(TermDates1))  'ライセンス発行日付
                FileGetObject(75, UserInfo2)  ' 基本ユーザーインフォメーション
                FileGetObject(75, UserSeed)        '  擬似乱数２の値 c
                FileGetObject(75, TermDates2)     '   使用期限平文
                TermLimitV = CInt(IssueDateV + Val(TermDates2)) 'ライセンス上の使用期限日付

                FileGetObject(75, UserInfo3)  '基本ユーザーインフォメーション

                FileClose(75)

            Else
                If Language = "ENG" Then
                    MsgBox("Invalid license. " & vbCrLf & "Program terminates.", , AppName)
                Else
                    MsgBox("ライセンスが正しくありません。" & vbCrLf & "実行を終了します", , AppName)
                End If

                driveDIV = 1 'エラー終了
                Check2DriveSerial = driveDIV
                GoTo ok1
            End If
            ' The generator is reseeded with Cgene and the same LSeed, and four five-digit hex
            ' parts give a 20-character key to compare with UserSeed.
            Rnd(Cgene)
            Randomize(LSeed)
            c = Hex(Int((LHiLimit1 - LLowLimit1 + 1) * Rnd() + LLowLimit1))
            d = Hex(Int((LHiLimit1 - LLowLimit1 + 1) * Rnd() + LLowLimit1))
            Dim S1 As String = Hex(Int((LHiLimit1 - LLowLimit1 + 1) * Rnd() + LLowLimit1))
            Dim S2 As String = Hex(Int((LHiLimit1 - LLowLimit1 + 1) * Rnd() + LLowLimit1))
            Dim KeyDB1
            KeyDB1 = c & d & S1 & S2
            If KeyDB1 = UserSeed Then
                ' A value of 2 is returned only when both the drive check and the key check pass.
                driveDIV = 2
                Check2DriveSerial = driveDIV
            Else
                If Language = "ENG" Then
                    MsgBox("Invalid license. " & vbCrLf & "Program terminates.", , AppName)
                Else
                    MsgBox("ライセンスが正しくありません" & vbCrLf & "実行を終了します", , AppName)
                End If
                driveDIV = 1 'エラー終了
                Check2DriveSerial = driveDIV
            End If

        Else
            Check2DriveSerial = driveDIV
        End If

ok1:

    End Function

End Module
