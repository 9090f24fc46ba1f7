' Stand-in for the Windows Notepad (Notepad.exe), a host program that File › NotePad starts through Shell.
' It is no editor: it starts and ends, so that Shell finds a program of that name beside MIVIRO.exe.
Module Notepad
    Sub Main()
    End Sub
End Module
