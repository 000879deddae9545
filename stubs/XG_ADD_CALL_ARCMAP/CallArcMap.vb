' Stand-in for XG_ADD_CALL_ARCMAP.exe, the program that hands a chosen address to ArcMap. ArcMap
' is not here: this records the command line it was started with, one line per start, in
' XG_ADD_CALL_ARCMAP.log beside itself.
Imports System.IO

Module CallArcMap

    Sub Main()
        Dim folder As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        File.AppendAllText(Path.Combine(folder, "XG_ADD_CALL_ARCMAP.log"), String.Join(" ", Environment.GetCommandLineArgs().Skip(1)) & Environment.NewLine)
    End Sub

End Module
