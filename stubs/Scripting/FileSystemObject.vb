' Stand-in for Scripting.FileSystemObject, the Windows scripting runtime (a COM library, not to be
' had here): the drives and files of this machine through System.IO. CreateObject finds the class
' by its ProgId. Where paths have no drive letters, a letter names the file system root.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject
    Public Sub New()
    End Sub

    Public ReadOnly Property Drives As List(Of Drive)
        Get
            Dim list As New List(Of Drive)
            For Each info As DriveInfo In DriveInfo.GetDrives()
                list.Add(New Drive(info))
            Next
            Return list
        End Get
    End Property

    ''' <summary>A drive letter ("C", "C:", "C:\") or a path on the drive.</summary>
    Public Function GetDrive(ByVal drive_spec As String) As Drive
        Dim root As String = GetDriveName(drive_spec)
        If Path.DirectorySeparatorChar = "\"c Then root &= "\"
        For Each info As DriveInfo In DriveInfo.GetDrives()
            If String.Compare(info.Name, root, True) = 0 Then Return New Drive(info)
        Next
        Throw New IOException("Device unavailable: " & drive_spec)
    End Function

    Public Function GetDriveName(ByVal path_spec As String) As String
        Dim s As String = path_spec.TrimEnd("\"c, "/"c)
        If (s.Length = 1 OrElse s.Length = 2 AndAlso s(1) = ":"c) AndAlso Char.IsLetter(s(0)) Then
            If Path.DirectorySeparatorChar = "\"c Then Return s.Substring(0, 1).ToUpper() & ":"
            Return "/"
        End If
        Return Path.GetPathRoot(GetAbsolutePathName(path_spec)).TrimEnd("\"c)
    End Function

    Public Function GetAbsolutePathName(ByVal path_spec As String) As String
        Return Path.GetFullPath(path_spec)
    End Function

    Public Function GetFile(ByVal file_spec As String) As File
        If Not System.IO.File.Exists(file_spec) Then Throw New FileNotFoundException("File not found", file_spec)
        Return New File(New FileInfo(file_spec))
    End Function
End Class

Public Class Drive
    Private m_Info As DriveInfo

    Friend Sub New(ByVal info As DriveInfo)
        m_Info = info
    End Sub

    ''' <summary>The letter, or "C" for the root of a file system without letters.</summary>
    Public ReadOnly Property DriveLetter As String
        Get
            If m_Info.Name = "/" Then Return "C"
            If m_Info.Name.Length >= 2 AndAlso m_Info.Name(1) = ":"c Then Return m_Info.Name.Substring(0, 1)
            Return ""
        End Get
    End Property

    Public ReadOnly Property Path As String
        Get
            Return m_Info.Name.TrimEnd("\"c)
        End Get
    End Property

    ''' <summary>0 unknown, 1 removable, 2 fixed, 3 network, 4 CD-ROM, 5 RAM disk.</summary>
    Public ReadOnly Property DriveType As Integer
        Get
            Select Case m_Info.DriveType
                Case IO.DriveType.Removable : Return 1
                Case IO.DriveType.Fixed : Return 2
                Case IO.DriveType.Network : Return 3
                Case IO.DriveType.CDRom : Return 4
                Case IO.DriveType.Ram : Return 5
                Case Else : Return 0
            End Select
        End Get
    End Property

    Public ReadOnly Property IsReady As Boolean
        Get
            Return m_Info.IsReady
        End Get
    End Property

    Public ReadOnly Property VolumeName As String
        Get
            Try
                Return m_Info.VolumeLabel
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    Public ReadOnly Property ShareName As String
        Get
            If DriveType = 3 Then Return Path
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' A 32-bit number fixed for this machine and drive: a hash of the machine id (or, lacking
    ''' one, the machine name) with the drive's name.
    ''' </summary>
    Public ReadOnly Property SerialNumber As Integer
        Get
            Dim id As String = Environment.MachineName
            For Each f As String In {"/etc/machine-id", "/var/lib/dbus/machine-id"}
                If System.IO.File.Exists(f) Then id = System.IO.File.ReadAllText(f).Trim() : Exit For
            Next
            Dim h As UInteger = 2166136261UI
            For Each c As Char In id & "|" & m_Info.Name
                h = CUInt((CULng(h Xor AscW(c)) * 16777619UL) And &HFFFFFFFFUL)
            Next
            Return BitConverter.ToInt32(BitConverter.GetBytes(h), 0)
        End Get
    End Property
End Class

Public Class File
    Private m_Info As FileInfo

    Friend Sub New(ByVal info As FileInfo)
        m_Info = info
    End Sub

    Public ReadOnly Property Path As String
        Get
            Return m_Info.FullName
        End Get
    End Property

    Public ReadOnly Property DateCreated As Date
        Get
            Return m_Info.CreationTime
        End Get
    End Property

    Public ReadOnly Property DateLastAccessed As Date
        Get
            Return m_Info.LastAccessTime
        End Get
    End Property

    Public ReadOnly Property DateLastModified As Date
        Get
            Return m_Info.LastWriteTime
        End Get
    End Property
End Class
