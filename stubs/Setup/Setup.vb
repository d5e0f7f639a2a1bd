' Stand-in for the new version's installer: the stand-in update server hands it out as Setup.exe,
' and all it does is tell that it ran, and from where.
Module Setup
    Sub Main()
        Console.WriteLine("Setup stand-in ran from " & Reflection.Assembly.GetExecutingAssembly().Location)
    End Sub
End Module
