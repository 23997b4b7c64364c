' Stand-in host program (not AutoCAD): placeholder entry point until the host lands.
Module Program
    Sub Main()
    End Sub
End Module
