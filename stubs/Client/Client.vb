' Stand-in for the game client that the launcher starts from AppData\bin with the game server's address.
' It writes the address it got to a file beside itself, so a run can read it.
Module Client
  Sub Main(args As String())
    File.WriteAllText(Reflection.Assembly.GetEntryAssembly().Location & ".txt", String.Join(" ", args))
  End Sub
End Module
