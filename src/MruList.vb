Option Strict Off
Option Explicit On
''' <summary>
''' The recently used files on a File menu. The entries stand above the menu's last item (Exit)
''' behind a separator, newest first, at most max_entries of them. They are kept between runs with
''' SaveSetting under the application name, and a click on one raises OpenFile with its path.
''' </summary>
Public Class MruList
    Public Event OpenFile(ByVal file_name As String)

    Private m_AppName As String
    Private m_FileMenu As ToolStripMenuItem
    Private m_MaxEntries As Short
    Private m_FileNames As New List(Of String)
    Private m_MenuItems As New List(Of ToolStripItem)

    Public Sub New(ByVal app_name As String, ByVal file_menu As ToolStripMenuItem, ByVal max_entries As Short)
        m_AppName = app_name
        m_FileMenu = file_menu
        m_MaxEntries = max_entries
        For i As Integer = 1 To m_MaxEntries
            Dim file_name As String = GetSetting(m_AppName, "FileMRU", "File" & i, "")
            If file_name <> "" Then m_FileNames.Add(file_name)
        Next
        ShowFiles()
    End Sub

    ''' <summary>
    ''' Puts the file at the top of the list (moving it there if it is already listed) and saves the list.
    ''' </summary>
    Public Sub Add(ByVal file_name As String)
        If file_name = "" Then Exit Sub
        m_FileNames.RemoveAll(Function(s) String.Compare(s, file_name, True) = 0)
        m_FileNames.Insert(0, file_name)
        If m_FileNames.Count > m_MaxEntries Then m_FileNames.RemoveRange(m_MaxEntries, m_FileNames.Count - m_MaxEntries)
        For i As Integer = 1 To m_MaxEntries
            If i <= m_FileNames.Count Then
                SaveSetting(m_AppName, "FileMRU", "File" & i, m_FileNames(i - 1))
            Else
                SaveSetting(m_AppName, "FileMRU", "File" & i, "")
            End If
        Next
        ShowFiles()
    End Sub

    Private Sub ShowFiles()
        For Each item As ToolStripItem In m_MenuItems
            m_FileMenu.DropDownItems.Remove(item)
        Next
        m_MenuItems.Clear()
        If m_FileNames.Count = 0 Then Exit Sub
        m_MenuItems.Add(New ToolStripSeparator)
        For i As Integer = 0 To m_FileNames.Count - 1
            Dim item As New ToolStripMenuItem("&" & (i + 1) & " " & m_FileNames(i))
            item.Tag = m_FileNames(i)
            AddHandler item.Click, AddressOf File_Click
            m_MenuItems.Add(item)
        Next
        Dim at As Integer = Math.Max(m_FileMenu.DropDownItems.Count - 1, 0)
        For i As Integer = m_MenuItems.Count - 1 To 0 Step -1
            m_FileMenu.DropDownItems.Insert(at, m_MenuItems(i))
        Next
    End Sub

    Private Sub File_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent OpenFile(CType(sender, ToolStripItem).Tag)
    End Sub
End Class
