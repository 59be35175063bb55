' Stand-in for MsiExec.exe, the Windows installer, which can't be had here: it removes nothing and
' only says what it was asked to remove (/x followed by the product code).
Module MsiExec
    Sub Main()
        Console.WriteLine("MsiExec stand-in: asked to remove " & Mid(Command(), 3))
    End Sub
End Module
