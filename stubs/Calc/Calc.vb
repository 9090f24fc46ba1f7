' Stand-in for the Windows Calculator (Calc.exe), a host program that File › Calculator starts through Shell.
' It is no calculator: it starts and ends, so that Shell finds a program of that name beside MIVIRO.exe.
Module Calc
    Sub Main()
    End Sub
End Module
