' Stand-in for the DirectX installer (DXSETUP.exe) that the launcher runs from its DirectX zip.
' It notes its arguments beside itself and installs a placeholder d3dx9_43.dll where the launcher looks for it,
' under both spellings that the launcher checks (one file on Windows, two here).
Module DXSETUP
  Sub Main(args As String())
    File.WriteAllText(Reflection.Assembly.GetEntryAssembly().Location & ".txt", String.Join(" ", args))
    For Each dll In {"\d3dx9_43.dll", "\D3DX9_43.dll"}
      File.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.System) + dll, "DirectX stand-in")
    Next
  End Sub
End Module
