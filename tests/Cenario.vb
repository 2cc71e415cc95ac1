' One test's scene: its own AppData (XDG_CONFIG_HOME), BYOND folder, registry keys and server data, the stand-in
' server on 127.0.0.1:8048 with the hosts setting pointed at it, and the message boxes answered as they come up.
' Run with MONO_IOMAP=all and HOME set to a scratch folder (see the README's test command).

Public NotInheritable Class Cenario
  Implements IDisposable

  ''' <summary>
  ''' Every data file that the constructor copies has ":8047/" rewritten to this port, so the
  ''' addresses in the served lists lead back to this scene's server.
  ''' </summary>
  Const Porta As Integer = 8048
  Shared ReadOnly Saida As String = Path.GetDirectoryName(GetType(Cenario).Assembly.Location)
  ''' <summary>
  ''' Lies under the real MyDocuments, not under Pasta, so every scene shares it. The constructor
  ''' and Dispose both delete its parent folder, so two scenes alive at once would wipe each other's
  ''' cache.
  ''' </summary>
  Public Shared ReadOnly Cache As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "BYOND", "cache")
  Public Shared ReadOnly Dlls As String() = {"/d3dx9_43.dll", "/D3DX9_43.dll"}
  ''' <summary>
  ''' A new random folder for each scene, holding the served data and the config folder. Dispose
  ''' deletes it whole.
  ''' </summary>
  Public ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
  Public ReadOnly Dados As String = Path.Combine(Pasta, "data")
  ''' <summary>
  ''' The launcher's AppData lands here because the constructor points XDG_CONFIG_HOME at Pasta's
  ''' config folder.
  ''' </summary>
  Public ReadOnly AppData As String = Path.Combine(Pasta, "config", "TheLostSword")
  Public ReadOnly Mensagens As New List(Of String)
  ''' <summary>
  ''' One answer is given to every box; tests set it before the click that asks a question.
  ''' </summary>
  Public Resposta As DialogResult = DialogResult.OK
  Public Form As Form1
  Private ReadOnly Servidor As HttpListener
  ''' <summary>
  ''' A WinForms timer ticks only while the UI thread pumps messages, such as inside a modal box's
  ''' loop or Esperar's DoEvents. That is when Responder answers boxes.
  ''' </summary>
  Private WithEvents Relogio As New Timer With {.Interval = 50}

  Shared Sub New()
    ' This runs once per process, so all scenes share one scratch registry. Each instance
    ' constructor resets the keys it relies on.
    Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()))
  End Sub

  Sub New(Optional directxInstalado As Boolean = True)
    Directory.CreateDirectory(Path.Combine(Dados, "directx"))
    Directory.CreateDirectory(Path.Combine(Dados, "bin"))
    For Each arquivo In Directory.GetFiles(Path.Combine(Saida, "data"))
      File.WriteAllText(Path.Combine(Dados, Path.GetFileName(arquivo)), File.ReadAllText(arquivo).Replace(":8047/", ":" & Porta & "/"))
    Next
    File.Copy(Path.Combine(Saida, "DXSETUP.exe"), Path.Combine(Dados, "directx", "DXSETUP.exe"))
    File.Copy(Path.Combine(Saida, "The Lost Sword.exe"), Path.Combine(Dados, "bin", "The Lost Sword.exe"))
    File.Copy(Path.Combine(Saida, "Update.exe"), Path.Combine(Dados, "Update.exe"))
    ' The launcher that the updater puts in place of the running one: the same file, as the runner here is the launcher.
    File.Copy(Application.ExecutablePath, Path.Combine(Dados, "TLS.exe"))
    Servidor = Server.Server.Iniciar(Porta, Dados)
    ' Form1 takes the hosts address from its settings, so this must be set before Abrir.
    TLS.My.MySettings.Default("Hosts") = "http://127.0.0.1:" & Porta & "/hosts"

    Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Pasta, "config"))
    Apagar(Path.GetDirectoryName(Cache))
    Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full").SetValue("Release", 528040)
    Registry.LocalMachine.CreateSubKey("Software\Microsoft\DirectX").SetValue("Version", "4.09.00.0904")
    ' False means a missing key is not an error; tests that need the key create it themselves.
    Registry.LocalMachine.DeleteSubKeyTree("Software\Dantom\BYOND", False)
    For Each dll In Dlls
      ' With directxInstalado False the files are removed, which is the state the DirectX download
      ' test starts from.
      If directxInstalado Then File.WriteAllText(dll, "") Else File.Delete(dll)
    Next
    Relogio.Start()
  End Sub

  ' Changes a line of a served list, such as a version or the status text.
  Sub Editar(lista As String, de As String, para As String)
    ' A plain text replace on the unencrypted .txt file. The server encrypts it on each request,
    ' so the change shows on the next fetch; if nothing matches, the file is left unchanged with
    ' no error.
    Dim arquivo = Path.Combine(Dados, lista)
    File.WriteAllText(arquivo, File.ReadAllText(arquivo).Replace(de, para))
  End Sub

  ' The game as a finished update leaves it.
  Sub InstalarJogo()
    Directory.CreateDirectory(Path.Combine(AppData, "bin"))
    Directory.CreateDirectory(Cache)
    File.WriteAllText(Path.Combine(AppData, "VersaoJogo.txt"), "1.0")
    File.WriteAllText(Path.Combine(AppData, "VersaoByond.txt"), "1.0")
    File.Copy(Path.Combine(Dados, "bin", "The Lost Sword.exe"), Path.Combine(AppData, "bin", "The Lost Sword.exe"))
    File.WriteAllText(Path.Combine(Cache, "TheLS.rsc"), "")
  End Sub

  Function Abrir() As Form1
    ' Show runs Form1's load handlers straight away; any box they raise is answered by Relogio
    ' inside the box's own modal loop.
    Form = New Form1()
    Form.Show()
    Return Form
  End Function

  Shared Sub Clicar(controle As Control)
    ' PerformClick does nothing on a disabled or hidden button, and exists only on buttons.
    ' Calling the protected OnClick reaches the handler for any control in any state.
    GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(controle, {EventArgs.Empty})
  End Sub

  Shared Function Esperar(condicao As Func(Of Boolean), Optional segundos As Integer = 30) As Boolean
    Dim relogio = Stopwatch.StartNew()
    ' Pumps messages while it polls, so timers and UI-thread callbacks keep running. The condition
    ' is checked once more on return, so a timeout gives False.
    While Not condicao() AndAlso relogio.Elapsed.TotalSeconds < segundos
      Application.DoEvents()
      Threading.Thread.Sleep(10)
    End While
    Return condicao()
  End Function

  Private Sub Responder(sender As Object, e As EventArgs) Handles Relogio.Tick
    ' Iterates over a copy, since answering a box closes it and changes OpenForms. A box is
    ' recognised by its private msgbox_text field, which other forms lack.
    For Each caixa As Form In Application.OpenForms.Cast(Of Form).ToList()
      Dim texto = caixa.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
      If texto IsNot Nothing AndAlso caixa.Visible Then
        Mensagens.Add(texto.GetValue(caixa))
        ' Setting DialogResult closes a modal box with that answer. The Visible check keeps a
        ' closing box from being counted again.
        caixa.DialogResult = Resposta
      End If
    Next
  End Sub

  Shared Sub Apagar(pasta As String)
    If Directory.Exists(pasta) Then Directory.Delete(pasta, True)
  End Sub

  Sub Dispose() Implements IDisposable.Dispose
    ' The launcher may already have closed and disposed itself.
    If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Dispose()
    Relogio.Dispose()
    ' Closing the listener makes GetContext throw HttpListenerException, which ends the server
    ' thread.
    Servidor.Close()
    Apagar(Pasta)
    Apagar(Path.GetDirectoryName(Cache))
    For Each arquivo In Dlls.Concat({"Update.exe", "Update.exe.txt"}.Select(Function(n) Path.Combine(Application.StartupPath, n)))
      File.Delete(arquivo)
    Next
  End Sub
End Class
