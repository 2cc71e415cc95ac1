' One test for each of the launcher's jobs, through Form1 as the program starts it, against the stand-ins.
Public Class Trabalhos

  <Fact>
  Sub Inicio_MostraOStatusDoServidorECriaAsPastas()
    ' Without InstalarJogo, and after the constructor deleted the cache's parent, both folders
    ' must have been made by the launcher.
    Using c As New Cenario()
      Dim f = c.Abrir()
      Assert.Equal("Servidor Online", f.OnlineMsg.Text)
      Assert.NotEqual(Drawing.Color.Red, f.OnlineMsg.ForeColor)
      Assert.True(Directory.Exists(c.AppData))
      Assert.True(Directory.Exists(Cenario.Cache))
    End Using
  End Sub

  <Fact>
  Sub DirectX_BaixaInstalaEContinuaNaChecagemDoLauncher()
    ' The DLLs are missing and the launcher version is raised, so the DirectX install is followed
    ' by the launcher check.
    Using c As New Cenario(directxInstalado:=False)
      c.Editar("cliente.txt", "VersaoLauncher ""1.0.16""", "VersaoLauncher ""1.0.17""")
      Dim f = c.Abrir()
      Assert.True(Cenario.Esperar(Function() f.Progresso.Text = "Atualização Disponível (Launcher)"))
      Assert.False(f.AtualizarBtn.InvokeRequired) ' shown by the form's own thread, so that it answers clicks
      ' Single also proves that no other box came up along the way.
      Assert.Contains("DirectX apropriado", c.Mensagens.Single())
      Assert.True(File.Exists(Path.Combine(c.AppData, "directx", "DXSETUP.exe.txt")))
      ' The downloaded zip is removed after extraction.
      Assert.False(File.Exists(Path.Combine(c.AppData, "directx.zip")))
      Assert.True(Cenario.Dlls.All(Function(dll) File.Exists(dll)))
    End Using
  End Sub

  <Fact>
  Sub AtualizacaoDoLauncher_BaixaEIniciaOUpdaterEFecha()
    Using c As New Cenario()
      c.Editar("cliente.txt", "VersaoLauncher ""1.0.16""", "VersaoLauncher ""1.0.17""")
      Dim updater = Path.Combine(Application.StartupPath, "Update.exe")
      ' A leftover placeholder; the launcher is expected to remove it at start, before any update
      ' is offered.
      File.WriteAllText(updater, "")
      Dim f = c.Abrir()
      Assert.False(File.Exists(updater))
      Assert.Equal("Atualização Disponível (Launcher)", f.Progresso.Text)
      Assert.True(f.AtualizarBtn.Visible)
      f.AtualizarBtn.PerformClick()
      Assert.True(Cenario.Esperar(Function() File.Exists(updater & ".txt")))
      Assert.Equal("http://127.0.0.1:8048/TLS.exe,xunit.console", File.ReadAllText(updater & ".txt"))
      Assert.True(f.IsDisposed)
    End Using
  End Sub

  <Fact>
  Sub ChecagemDoJogo_ComTudoInstaladoFicaProntoParaJogar()
    Using c As New Cenario()
      c.InstalarJogo()
      Dim f = c.Abrir()
      Assert.Equal("Jogo atualizado e pronto", f.Progresso.Text)
      Assert.True(f.Jogar.Enabled)
      ' With the installed versions matching the served ones, no update is offered.
      Assert.False(f.AtualizarBtn.Visible)
    End Using
  End Sub

  <Fact>
  Sub AtualizacaoDoJogo_BaixaEExtraiOsArquivosEGravaAsVersoes()
    Using c As New Cenario()
      Dim f = c.Abrir()
      ' A fresh scene has no version files, so an update is offered and Jogar stays off until it
      ' finishes.
      Assert.Equal("Atualização Disponível", f.Progresso.Text)
      Assert.False(f.Jogar.Enabled)
      f.AtualizarBtn.PerformClick()
      Assert.True(Cenario.Esperar(Function() f.Progresso.Text = "Atualização Concluída"))
      Assert.True(f.Jogar.Enabled)
      Assert.Equal(100, f.BarraDeDownload.Value)
      Assert.True(File.Exists(Path.Combine(c.AppData, "bin", "The Lost Sword.exe")))
      ' The bin zip is removed after it is extracted.
      Assert.False(File.Exists(Path.Combine(c.AppData, "bin.zip")))
      ' Content of the rsc template in the test data, with a trailing LF, reaches the cache
      ' through the download.
      Assert.Equal("Stand-in for the game file." & vbLf, File.ReadAllText(Path.Combine(Cenario.Cache, "TheLS.rsc")))
      ' Both version files get the versions from the served list once the update finishes.
      Assert.Equal("1.0", File.ReadAllText(Path.Combine(c.AppData, "VersaoByond.txt")))
      Assert.Equal("1.0", File.ReadAllText(Path.Combine(c.AppData, "VersaoJogo.txt")))
    End Using
  End Sub

  <Fact>
  Sub Jogar_IniciaOClienteComOEnderecoDoServidorEFecha()
    Using c As New Cenario()
      c.InstalarJogo()
      Dim f = c.Abrir()
      f.Jogar.PerformClick()
      Dim endereco = Path.Combine(c.AppData, "bin", "The Lost Sword.exe.txt")
      Assert.True(Cenario.Esperar(Function() File.Exists(endereco)))
      Assert.Equal("127.0.0.1:5000", File.ReadAllText(endereco))
      Assert.True(f.IsDisposed)
    End Using
  End Sub

  <Fact>
  Sub Reparar_ApagaOsArquivosEChecaDeNovo()
    Using c As New Cenario()
      c.InstalarJogo()
      ' With the key present, repair takes the registry branch; the other repair test covers the
      ' branch without the key.
      Registry.LocalMachine.CreateSubKey("Software\Dantom\BYOND")
      Dim f = c.Abrir()
      c.Resposta = DialogResult.Yes
      f.Reparar.PerformClick()
      Assert.Contains("tem certeza?", c.Mensagens.Single())
      Assert.Equal("Atualização Disponível", f.Progresso.Text)
      Assert.False(File.Exists(Path.Combine(Cenario.Cache, "TheLS.rsc")))
      ' Repair writes "1", which differs from the served version, so the launcher offers the
      ' update again.
      Assert.Equal("1", File.ReadAllText(Path.Combine(c.AppData, "VersaoJogo.txt")))
      Assert.True(f.AtualizarBtn.Visible)
    End Using
  End Sub

  <Fact>
  Sub Fechar_ApagaOUpdaterEFecha()
    Using c As New Cenario()
      Dim f = c.Abrir()
      Dim updater = Path.Combine(Application.StartupPath, "Update.exe")
      File.WriteAllText(updater, "")
      Cenario.Clicar(f.Fechar)
      ' Closing the launcher removes the Update.exe beside it before the form is disposed.
      Assert.False(File.Exists(updater))
      Assert.True(f.IsDisposed)
    End Using
  End Sub

  <Fact>
  Sub ErroDoServidor_ConfigDoClienteFora_AvisaEFecha()
    Using c As New Cenario()
      ' Missing cliente.txt makes /cliente answer 404. This error gives exactly one box and
      ' disposes the form, unlike the hosts error, which only hides it.
      File.Delete(Path.Combine(c.Dados, "cliente.txt"))
      Dim f = c.Abrir()
      Assert.Equal({"Erro:LN485 Servidor não está respondendo"}, c.Mensagens)
      Assert.True(f.IsDisposed)
    End Using
  End Sub
End Class
