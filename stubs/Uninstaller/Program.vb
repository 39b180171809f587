' Stand-in for the installer's uninstaller (unins000.exe), an outside program: it only records
' that it ran, by appending a line to unins000.log beside it.
Module Program
    Sub Main()
        ' The path it was started by may hold backslashes (%WinDir%\tmp_01_03\unins000.exe).
        Dim sHere As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, "/"c))
        IO.File.AppendAllText(IO.Path.Combine(sHere, "unins000.log"), "Uninstaller ran " & Now.ToString("s") & Environment.NewLine)
    End Sub
End Module
