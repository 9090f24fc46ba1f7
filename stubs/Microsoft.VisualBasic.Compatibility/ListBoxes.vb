' Stand-in for DirListBox, FileListBox and DriveListBox of Microsoft.VisualBasic.Compatibility.VB6,
' the VB6 compatibility library, which is not to be had here. They list the real file system.
Imports System.IO
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>The folders from the root down to Path, then Path's subfolders.</summary>
    Public Class DirListBox
        Inherits ListBox

        Private current As String = Directory.GetCurrentDirectory()
        Private ReadOnly listed As New List(Of String)

        Public Event Change As EventHandler

        Public Property Path() As String
            Get
                Return current
            End Get
            Set(ByVal value As String)
                current = System.IO.Path.GetFullPath(value)
                listed.Clear()
                Items.Clear()
                Dim up As DirectoryInfo = New DirectoryInfo(current)
                Do While up IsNot Nothing
                    listed.Insert(0, up.FullName)
                    up = up.Parent
                Loop
                If Directory.Exists(current) Then listed.AddRange(Directory.GetDirectories(current))
                For Each folder As String In listed
                    Items.Add(If(System.IO.Path.GetFileName(folder), folder))
                Next
                RaiseEvent Change(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' The index here is a plain position counted from the drive root. In VB6's DirListBox,
        ''' DirList(-1) is Path itself, -2 and lower are its parents, and 0 upward are its
        ''' subfolders; DirListIndex uses the same numbering.
        ''' </summary>
        Public ReadOnly Property DirList(ByVal index As Integer) As String
            Get
                Return listed(index)
            End Get
        End Property

        Public ReadOnly Property DirListIndex() As Integer
            Get
                Return If(SelectedIndex < 0, listed.IndexOf(current), SelectedIndex)
            End Get
        End Property
    End Class

    ''' <summary>The files of Path that fit Pattern (patterns split by ;).</summary>
    Public Class FileListBox
        Inherits ListBox

        Private folder As String = Directory.GetCurrentDirectory()
        Private filePattern As String = "*.*"

        ''' <summary>
        ''' This value is only stored: Refill lists files without looking at their attributes. In
        ''' VB6's FileListBox, the ReadOnly, Hidden and System settings decide which files are
        ''' shown.
        ''' </summary>
        Public Property [ReadOnly] As Boolean = True

        Public Property Path() As String
            Get
                Return folder
            End Get
            Set(ByVal value As String)
                folder = value
                Refill()
            End Set
        End Property

        Public Property Pattern() As String
            Get
                Return filePattern
            End Get
            Set(ByVal value As String)
                filePattern = value
                Refill()
            End Set
        End Property

        Public Property FileName() As String
            Get
                Return If(SelectedItem Is Nothing, "", CStr(SelectedItem))
            End Get
            Set(ByVal value As String)
                SelectedItem = value
            End Set
        End Property

        Private Sub Refill()
            Items.Clear()
            If Not Directory.Exists(folder) Then Return
            For Each one As String In filePattern.Split(";"c)
                For Each file As String In Directory.GetFiles(folder, one.Trim())
                    Items.Add(System.IO.Path.GetFileName(file))
                Next
            Next
        End Sub
    End Class

    ''' <summary>The drives of this machine; Drive is the root of the chosen one.</summary>
    Public Class DriveListBox
        Inherits ComboBox

        Public Sub New()
            For Each root As String In Directory.GetLogicalDrives()
                Items.Add(root)
            Next
        End Sub

        Public Property Drive() As String
            Get
                Return If(SelectedItem Is Nothing, Directory.GetDirectoryRoot(Directory.GetCurrentDirectory()), CStr(SelectedItem))
            End Get
            Set(ByVal value As String)
                Dim root As String = Directory.GetDirectoryRoot(System.IO.Path.GetFullPath(value))
                If Not Items.Contains(root) Then Items.Add(root)
                SelectedItem = root
            End Set
        End Property
    End Class

End Namespace
