' Stand-in for CheckDrive.Common, the outside licence library (the program uses it only when
' DLLflag = 1). As a licence stand-in it refuses every check and reads or writes nothing:
' Check0DriveSerial finds no licence (0, the program's own trial path), Check2DriveSerial fails
' (1, below the 2 the callers require) and OpenNosfiFile cannot deploy the system (2).
Public Class Common
    Public Function Check0DriveSerial(ByVal RelStageFlag As Object, ByVal Language As Object, ByVal UserInfo1 As Object, ByVal UserInfo2 As Object,
                                      ByVal UserInfo3 As Object, ByVal TermDates1 As Object, ByVal TermDates2 As Object, ByVal UserRandom As Object,
                                      ByVal HostEther As Object, ByVal IssueDateV As Object, ByVal TermLimitV As Object, ByVal BaseDateV As Object,
                                      ByVal USBserial As Object, ByVal ProgType As Object, ByVal ProgTypeRan As Object, ByVal MnuZm As Object) As Short
        Return 0
    End Function

    Public Function Check2DriveSerial(ByVal RelStageFlag As Object, ByVal Language As Object, ByVal UserInfo1 As Object, ByVal UserInfo2 As Object,
                                      ByVal UserInfo3 As Object, ByVal TermDates1 As Object, ByVal TermDates2 As Object, ByVal UserRandom As Object,
                                      ByVal HostEther As Object, ByVal IssueDateV As Object, ByVal TermLimitV As Object, ByVal BaseDateV As Object) As Short
        Return 1
    End Function

    Public Function OpenNosfiFile(ByVal USBserial As Object, ByVal LoginString As Object, ByVal UserInfo1 As Object, ByVal UserInfo2 As Object,
                                  ByVal UserInfo3 As Object, ByVal TermDates1 As Object, ByVal TermDates2 As Object, ByVal BaseDateV As Object,
                                  ByVal IssueDateV As Object, ByVal TermLimitV As Object, ByVal ProgType As Object, ByVal ProgTypeRan As Object,
                                  ByVal MnuZm As Object) As Short
        Return 2
    End Function

    Public Sub WriteNosfiData(ByVal USBserial As Object, ByVal LoginString As Object, ByVal UserInfo1 As Object, ByVal UserInfo2 As Object,
                              ByVal UserInfo3 As Object, ByVal TermDates1 As Object, ByVal TermDates2 As Object, ByVal BaseDateV As Object,
                              ByVal IssueDateV As Object, ByVal TermLimitV As Object, ByVal ProgType As Object, ByVal ProgTypeRan As Object,
                              ByVal MnuZm As Object)
    End Sub
End Class
