' Stand-in for the launcher's updater (Update.exe). The launcher starts it with "UrlLauncher,Name" (spaces in
' Name as "_"); it downloads UrlLauncher, puts it in place of Name.exe in its folder, and then notes its argument beside itself.
Module Update
  Sub Main(args As String())
    Dim pasta = Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location)
    Dim partes = args(0).Split(","c)
    Dim launcher = Path.Combine(pasta, partes(1).Replace("_", " ") & ".exe")
    Using w As New WebClient()
      w.DownloadFile(partes(0), launcher & ".new")
    End Using
    File.Delete(launcher)
    File.Move(launcher & ".new", launcher)
    File.WriteAllText(Path.Combine(pasta, "Update.exe.txt"), String.Join(" ", args))
  End Sub
End Module
