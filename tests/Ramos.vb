' The branches and error paths that the jobs rest on.
Public Class Ramos

  ''' <summary>
  ''' The served status text is changed to something other than "Servidor Online", so the launcher
  ''' marks the server as down.
  ''' </summary>
  <Fact>
  Sub ServidorOffline_StatusVermelhoJogarDesligadoEAMensagemNoClique()
    Using c As New Cenario()
      c.InstalarJogo()
      c.Editar("cliente.txt", "Servidor Online", "Servidor em manutenção")
      Dim f = c.Abrir()
      Assert.Equal("Servidor em manutenção", f.OnlineMsg.Text)
      Assert.Equal(Drawing.Color.Red, f.OnlineMsg.ForeColor)
      Assert.Equal("Jogo atualizado e pronto", f.Progresso.Text)
      Assert.False(f.Jogar.Enabled)
      ' Jogar is disabled, so only Clicar reaches its handler. The handler shows the status text
      ' in a box, never starts the client (no note beside it) and closes the form.
      Cenario.Clicar(f.Jogar)
      Assert.Equal({"Servidor em manutenção"}, c.Mensagens)
      Assert.False(File.Exists(Path.Combine(c.AppData, "bin", "The Lost Sword.exe.txt")))
      Assert.True(f.IsDisposed)
    End Using
  End Sub

  <Fact>
  Sub Jogar_SemOClienteAvisaEAtualizaDeNovo()
    Using c As New Cenario()
      c.InstalarJogo()
      Dim f = c.Abrir()
      Dim cliente = Path.Combine(c.AppData, "bin", "The Lost Sword.exe")
      ' The client is deleted after the load check has passed, so it is missing only when Jogar is
      ' clicked. The launcher then warns and downloads the Core files again.
      File.Delete(cliente)
      f.Jogar.PerformClick()
      Assert.Equal({"Algo deu errado, precisaremos atualizar novamente"}, c.Mensagens)
      Assert.Equal("Baixando atualizações (Core)", f.Progresso.Text)
      Assert.True(Cenario.Esperar(Function() f.Progresso.Text = "Atualização Concluída"))
      Assert.False(f.IsDisposed)
      Assert.True(File.Exists(cliente))
    End Using
  End Sub

  ' A download that the server doesn't have: the launcher tells the player and closes, and marks nothing as done.
  <Theory>
  <InlineData("TheLS.rsc", "Erro:LN363 Não foi possível atualizar, tente novamente e caso o erro persista baixe a nova versão do site do jogo!")>
  <InlineData("directx", "Erro:LN99 Não foi possivel instalar o DirectX, reinicie seu computador")>
  <InlineData("Update.exe", "Erro:LN145 Não foi possivel atualizar! Favor baixe a nova versão do site do jogo")>
  Sub DownloadQueFalha_AvisaEFecha(arquivo As String, mensagem As String)
    ' Only the DirectX case drops the DLLs, so that the launcher goes on to download DirectX; the
    ' other cases keep them.
    Using c As New Cenario(directxInstalado:=arquivo <> "directx")
      ' Raising the served launcher version from 1.0.16 to 1.0.17 sends the launcher down the
      ' updater path.
      If arquivo = "Update.exe" Then c.Editar("cliente.txt", "VersaoLauncher ""1.0.16""", "VersaoLauncher ""1.0.17""")
      ' "directx" is a folder that is served as a zip, while the other names are plain files. The
      ' folder is removed first, so File.Delete never meets a directory, and each call ignores a
      ' missing entry.
      Cenario.Apagar(Path.Combine(c.Dados, arquivo))
      File.Delete(Path.Combine(c.Dados, arquivo))
      Dim f = c.Abrir()
      ' The button shows only when an update is offered, so in some cases the download starts
      ' without a click.
      If f.AtualizarBtn.Visible Then f.AtualizarBtn.PerformClick()
      Assert.True(Cenario.Esperar(Function() f.IsDisposed, 10))
      ' Last is used because earlier boxes, such as the DirectX notice, can come before the error.
      Assert.Equal(mensagem, c.Mensagens.Last())
      Dim versao = Path.Combine(c.AppData, "VersaoJogo.txt")
      ' Passes if the version file is missing, or if it holds anything other than the "1.0" that a
      ' finished update would write.
      Assert.False(File.Exists(versao) AndAlso File.ReadAllText(versao) = "1.0")
    End Using
  End Sub

  <Fact>
  Sub AtualizacaoDoJogo_SoAVersaoDoJogoMudou_BaixaSoOJogo()
    Using c As New Cenario()
      c.InstalarJogo()
      ' Only the game version differs, while the Byond version and the launcher version still
      ' match.
      c.Editar("cliente.txt", "VersaoJogo ""1.0""", "VersaoJogo ""1.1""")
      Dim f = c.Abrir()
      Assert.Equal("Atualização Disponível", f.Progresso.Text)
      ' With the served client gone, the client check below holds when the bin files are not
      ' fetched again.
      File.Delete(Path.Combine(c.Dados, "bin", "The Lost Sword.exe"))
      f.AtualizarBtn.PerformClick()
      Assert.True(Cenario.Esperar(Function() f.Progresso.Text = "Atualização Concluída"))
      Assert.Equal("1.1", File.ReadAllText(Path.Combine(c.AppData, "VersaoJogo.txt")))
      Assert.True(File.Exists(Path.Combine(c.AppData, "bin", "The Lost Sword.exe")))
      ' InstalarJogo left this file empty, so any content shows the game file was downloaded
      ' again.
      Assert.NotEqual("", File.ReadAllText(Path.Combine(Cenario.Cache, "TheLS.rsc")))
    End Using
  End Sub

  <Fact>
  Sub Reparar_RespondidoNao_NaoMudaNada()
    Using c As New Cenario()
      c.InstalarJogo()
      Dim f = c.Abrir()
      c.Resposta = DialogResult.No
      f.Reparar.PerformClick()
      ' The only box is the confirmation; answering No leaves versions, files and state as they
      ' were.
      Assert.Single(c.Mensagens)
      Assert.Equal("Jogo atualizado e pronto", f.Progresso.Text)
      Assert.True(f.Jogar.Enabled)
      Assert.Equal("1.0", File.ReadAllText(Path.Combine(c.AppData, "VersaoJogo.txt")))
      Assert.True(File.Exists(Path.Combine(Cenario.Cache, "TheLS.rsc")))
    End Using
  End Sub

  <Fact>
  Sub Reparar_SemAChaveDoByond_ApagaOsArquivosDaPastaByond()
    Using c As New Cenario()
      c.InstalarJogo()
      ' Stands for any file in the cache's parent folder. The constructor deleted the registry
      ' key, so repair takes the branch without the key.
      Dim byond = Path.Combine(Path.GetDirectoryName(Cenario.Cache), "pager.txt")
      File.WriteAllText(byond, "")
      Dim f = c.Abrir()
      c.Resposta = DialogResult.Yes
      f.Reparar.PerformClick()
      Assert.False(File.Exists(byond))
      Assert.True(File.Exists(Path.Combine(Cenario.Cache, "TheLS.rsc")))
    End Using
  End Sub

  <Fact>
  Sub ErroDoServidor_ListaDeHostsIlegivel_AvisaEFecha()
    Using c As New Cenario()
      ' Renamed, the file is no longer found as hosts.txt, so the server sends it raw instead of
      ' encrypted and the launcher can't read the list.
      File.Move(Path.Combine(c.Dados, "hosts.txt"), Path.Combine(c.Dados, "hosts"))
      Dim f = c.Abrir()
      Assert.Equal("Erro:LN442 Servidor não está respondendo", c.Mensagens.First())
      ' On this error the launcher is hidden, not disposed.
      Assert.False(f.Visible)
      ' Mono leaves a quit message of the closed launcher in the queue; an empty modal loop takes it.
      Using vazio As New Form()
        ' Closes as soon as it is shown; its modal loop is only there to pump the queue once.
        AddHandler vazio.Shown, Sub() vazio.Close()
        vazio.ShowDialog()
      End Using
    End Using
  End Sub
End Class
