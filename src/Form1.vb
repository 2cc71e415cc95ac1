Imports System.Net
Imports System.IO
Imports System.IO.Compression
Imports System.Threading

Public Class Form1

  ''' <summary>
  ''' Launcher version this build reports; ChecarAtualizacaoLauncher compares it as text with
  ''' VersaoLauncher from the server list, and any difference (not just a higher number) counts as
  ''' an available launcher update.
  ''' </summary>
  Dim VersaoLauncherAtual = "1.0.16"
  Dim Pasta As String = "TheLostSword"
  ''' <summary>
  ''' 1-based position of the token in the decrypted Host text that PegarLinkCliente reads into
  ''' SiteCliente.
  ''' </summary>
  Dim PosicaoCliente As Integer = 10
  Dim Rsc As String = "TheLS.rsc"
  ''' <summary>
  ''' Key PegarLinks passes to PasswordDecrypt for the text downloaded from SiteCliente.
  ''' </summary>
  Dim KeyDeEncriptacao As String = "<CONFIG_KEY>"
  ''' <summary>
  ''' Base name of the executable that must exist in AppData\bin; Iniciar and Jogar_Click treat its
  ''' absence as an outdated core.
  ''' </summary>
  Dim NomeDreamSeeker As String = "The Lost Sword"

  Dim VersaoJogo As String
  Dim UrlJogo As String
  Dim VersaoByond As String
  Dim UrlByond As String
  Dim VersaoLauncher As String
  Dim UrlLauncher As String
  Dim MsgOffline As String
  Dim IP As String

  ''' <summary>
  ''' Set by WebBrowser1_DocumentCompleted; from then on WebBrowser1_Navigating sends navigation to
  ''' the default browser instead.
  ''' </summary>
  Dim docComplete As Boolean = False
  ''' <summary>
  ''' False means an outdated launcher or game only enables the update button; AtualizarBtn_Click
  ''' sets it True so the same checks start the downloads instead.
  ''' </summary>
  Dim Atualizando As Boolean = False
  ''' <summary>
  ''' "1" means current and "0" means a download is needed; Iniciar and Jogar_Click only ever set
  ''' these to "0", and only the download-completion handlers set them back to "1".
  ''' </summary>
  Dim ByondAtualizado As String = "1"
  Dim JogoAtualizado As String = "1"

  Dim h As System.Net.WebClient = New System.Net.WebClient()
  ''' <summary>
  ''' Runs during form construction, before Form1_Load; the result is encrypted text that every
  ''' caller decrypts with the host key and splits into quote-separated tokens.
  ''' </summary>
  Dim Host As String = h.DownloadString(My.Settings.Hosts)

  Dim Updater As String
  Dim SiteCliente As String
  ''' <summary>
  ''' Per-user folder that holds the version files, the bin folder and the temporary zip downloads.
  ''' </summary>
  Dim AppData As String = System.Environment.GetFolderPath(
  Environment.SpecialFolder.ApplicationData) + "\" + Pasta
  Dim Nome As String

  Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    ' Pixels painted in the form's own back colour become see-through, so only the controls and
    ' images show.
    Me.TransparencyKey = Me.BackColor

    Dim args As String() = Environment.GetCommandLineArgs
    Dim caminho As String
    caminho = args(0)

    ' Executable name without folder and ".exe", e.g. "C:\Games\Lost Sword.exe" gives "Lost
    ' Sword"; TerminouDownloadUpdater passes it to Update.exe.
    Nome = System.IO.Path.GetFileName(caminho)
    Nome = Nome.Replace(".exe", "")

    Dim regkey As Microsoft.Win32.RegistryKey
    'Checa se o .net framework 4.5 ou maior está instalado
    Dim releaseKey As String
    ' The "Release" value under this key is only written by .NET Framework 4.5 and later, so its
    ' absence is read as an older runtime.
    regkey = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full")
    releaseKey = regkey.GetValue("Release")

    If releaseKey Is Nothing Then
      MsgBox("Você precisa do .net framework 4.5.2 ou maior para jogar")
      OpenUrl("https://www.microsoft.com/net/download/dotnet-framework-runtime/net452")
      Me.Invoke(New MethodInvoker(AddressOf Me.Close))
    End If

    ' Order matters: the leftover updater is removed first, PegarLinkCliente sets SiteCliente, and
    ' only then can PegarLinks download and parse the server list that fills MsgOffline and the
    ' version fields.
    ApagarUpdater()
    PegarLinkCliente()
    PegarLinks()
    OnlineMsg.Text = MsgOffline
    ' Only the exact server text "Servidor Online" allows play; any other message is shown in red
    ' and the play button stays off.
    If MsgOffline <> "Servidor Online" Then
      OnlineMsg.ForeColor = Color.Red
      Jogar.Enabled = False
    End If
    'Checar se os arquivos necessarios existem
    If Not System.IO.Directory.Exists(AppData) Then
      MkDir(AppData)
    End If
    ' The game resource file is downloaded into Documents\BYOND\cache, so the folder must exist
    ' before any download writes there.
    If Not System.IO.Directory.Exists(System.Environment.GetFolderPath(
  Environment.SpecialFolder.MyDocuments) + "\BYOND\cache") Then
      MkDir(System.Environment.GetFolderPath(
  Environment.SpecialFolder.MyDocuments) + "\BYOND\cache")
    End If

    'Pegar o url de download do DirectX
    Dim c As Integer
    Dim DecryptedDownloadUrlHost As String
    Dim DecryptedDownloadUrlDirectX As String = ""
    Dim cryptTxt = Host
    DecryptedDownloadUrlHost = PasswordDecrypt(cryptTxt, "<HOST_KEY>")

    'Split string based on quotes
    Dim delimiters As Char = Nothing

    ' delimiters is the null character, so the array holds the null character and a double quote;
    ' Split drops empty pieces. For `x "a" "b"` the tokens are `x `, `a`, ` `, `b`, so quoted
    ' values land at even positions.
    Dim delimeterChars() As Char = (delimiters & ControlChars.Quote)
    Dim wordArray As String() = DecryptedDownloadUrlHost.Split(delimeterChars, StringSplitOptions.RemoveEmptyEntries)

    'Use For Each loop over words
    For Each word As String In wordArray
      ' c counts tokens from 1; the 6th token of the host list is taken as the DirectX package
      ' URL.
      c = c + 1
      If c = 6 Then
        DecryptedDownloadUrlDirectX = word
      End If
    Next word

    Dim regkeyDirectX As Microsoft.Win32.RegistryKey
    regkeyDirectX = My.Computer.Registry.LocalMachine.OpenSubKey("Software\Microsoft\DirectX")

    Dim directxVersionStr As String = regkeyDirectX.GetValue("Version").ToString()
    ' The DirectX package is installed when the registry has no DirectX version or d3dx9_43.dll is
    ' not in the system folder; `Or` evaluates every condition.
    If directxVersionStr Is Nothing Or Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) +
                           "\d3dx9_43.dll") Or Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) +
                           "\D3DX9_43.dll") Then
      ' A stale directx.zip is removed first so the new download starts from nothing.
      Try
        If File.Exists(AppData + "\directx.zip") = True Then
          System.IO.File.Delete(AppData + "\directx.zip")
        End If
      Catch ex As Exception
        MsgBox("Erro:LN99 Não foi possivel instalar o DirectX, reinicie seu computador")
        Me.Invoke(New MethodInvoker(AddressOf Me.Close))
      End Try
      Progresso.Text = "Baixando DirectX"
      Dim wb = New WebClient
      AddHandler wb.DownloadProgressChanged, AddressOf BaixandoDirectX
      AddHandler wb.DownloadFileCompleted, AddressOf TerminouDownloadDirectX
      ' Continues asynchronously in TerminouDownloadDirectX, which ends by calling
      ' ChecarAtualizacaoLauncher, so both branches reach the launcher check.
      wb.DownloadFileAsync(New Uri(DecryptedDownloadUrlDirectX), AppData + "\directx.zip")
    Else
      ChecarAtualizacaoLauncher()
    End If

  End Sub


  ''' <summary>
  ''' Pumps UI messages for 5 seconds through ESPERA before running the launcher check.
  ''' </summary>
  Private Sub Comecar()
    ESPERA(5000)
    ChecarAtualizacaoLauncher()
  End Sub


  ''' <summary>
  ''' Entry point of the update chain: the launcher is checked before the game, so Iniciar (and
  ''' through it Atualizar) runs only while the launcher version matches.
  ''' </summary>
  Private Sub ChecarAtualizacaoLauncher()
    If VersaoLauncher = VersaoLauncherAtual Then
      Me.Invoke(New MethodInvoker(AddressOf Me.Iniciar))
    End If

    ' `a = b = False` compares (a = b) with False, so this is true when the versions differ.
    If VersaoLauncher = VersaoLauncherAtual = False And Atualizando = False Then
      BarraDeDownload.Value = 0
      Progresso.Text = "Atualização Disponível (Launcher)"
      AtualizarBtn.Visible = True
      AtualizarBtn.Enabled = True
      Reparar.Enabled = True
    End If
    'Atualizar launcher
    If VersaoLauncher = VersaoLauncherAtual = False And Atualizando = True Then

      ' Only reached after the update button was pressed while the launcher version differs.
      Dim c As Integer
      Dim DecryptedDownloadUrlHost As String
      Dim DecryptedDownloadUrlUpdater As String
      Dim cryptTxt As String = Host
      DecryptedDownloadUrlHost = PasswordDecrypt(cryptTxt, "<HOST_KEY>")

      'Split string based on quotes
      Dim delimiters As Char = Nothing

      Dim delimeterChars() As Char = (delimiters & ControlChars.Quote)
      Dim wordArray As String() = DecryptedDownloadUrlHost.Split(delimeterChars, StringSplitOptions.RemoveEmptyEntries)
      DecryptedDownloadUrlUpdater = ""
      'Use For Each loop over words
      For Each word As String In wordArray
        c = c + 1
        ' The 4th token of the decrypted host list is the updater download URL; if there are fewer
        ' tokens it stays "" and the launcher closes below.
        If c = 4 Then
          DecryptedDownloadUrlUpdater = word
        End If
      Next word

      Progresso.Text = "Baixando Updater"
      'Baixar Bin
      If DecryptedDownloadUrlUpdater = "" Then
        MsgBox("Erro:LN145 Não foi possivel atualizar! Favor baixe a nova versão do site do jogo")
        Me.Invoke(New MethodInvoker(AddressOf Me.Close))
        Exit Sub
      End If
      Dim w = New WebClient
      AddHandler w.DownloadProgressChanged, AddressOf BaixandoUpdater
      AddHandler w.DownloadFileCompleted, AddressOf TerminouDownloadUpdater
      ' Update.exe is saved next to the launcher executable; TerminouDownloadUpdater runs it and
      ' ApagarUpdater deletes it on the next start or on exit.
      w.DownloadFileAsync(New Uri(DecryptedDownloadUrlUpdater), Application.StartupPath + "\Update.exe")
      SetAttr(Application.StartupPath + "\Update.exe", vbHidden)
    End If

  End Sub

  ''' <summary>
  ''' Compares local version files and installed files with the server list, sets the two flags,
  ''' then shows the ready or update-available state, or calls Atualizar when the user already asked
  ''' to update.
  ''' </summary>
  Private Sub Iniciar()

    'Checar Versao do jogo
    Dim Caminho As String
    Caminho = AppData + "\VersaoJogo.txt"

    ' On first run the file is created holding "1", so any server version other than "1" (e.g.
    ' "3") makes the comparison below mark the game as outdated.
    If Not IO.File.Exists(Caminho) Then
      System.IO.File.Create(Caminho).Close()
      SetAttr(Caminho, vbHidden)
      Dim fs = New FileStream(Caminho, FileMode.OpenOrCreate)
      Dim writer = New StreamWriter(fs)
      writer.Write("1")
      writer.Close()
      fs.Close()
    End If

    Using reader = New StreamReader(Caminho)
      Dim Txt As String = reader.ReadLine()
      ' Plain text comparison of the first line with the server value; only the first line of the
      ' file is read.
      If VersaoJogo <> Txt Then
        BarraDeDownload.Value = 0
        JogoAtualizado = "0"
      End If
    End Using
    'Checar Versao do Byond
    Dim Caminho_Byond As String
    Caminho_Byond = AppData + "\VersaoByond.txt"

    If Not IO.File.Exists(Caminho_Byond) Then
      System.IO.File.Create(Caminho_Byond).Close()
      SetAttr(Caminho_Byond, vbHidden)
      Dim fs = New FileStream(Caminho_Byond, FileMode.OpenOrCreate)
      Dim writer = New StreamWriter(fs)
      writer.Write("1")
      writer.Close()
      fs.Close()
    End If

    Using reader = New StreamReader(Caminho_Byond)
      Dim Txt As String = reader.ReadLine()
      If VersaoByond <> Txt Then
        BarraDeDownload.Value = 0
        ByondAtualizado = "0"
      End If
    End Using

    Dim CaminhoRsc = System.Environment.GetFolderPath(
  Environment.SpecialFolder.MyDocuments) + "\BYOND\cache\" + Rsc
    ' A missing resource file forces a game download even when the version file matches.
    If Not File.Exists(CaminhoRsc) Then
      BarraDeDownload.Value = 0
      JogoAtualizado = "0"
    End If

    Dim regkeyDirectX As Microsoft.Win32.RegistryKey
    regkeyDirectX = My.Computer.Registry.LocalMachine.OpenSubKey("Software\Microsoft\DirectX")

    Dim directxVersionStr As String = regkeyDirectX.GetValue("Version").ToString()

    ' Missing DreamSeeker executable or DirectX files mark the core as outdated, so Atualizar
    ' downloads bin.zip again.
    If Not File.Exists(AppData + "\bin\" + NomeDreamSeeker + ".exe") Or directxVersionStr Is Nothing Or Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) +
                           "\d3dx9_43.dll") Or Not File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) +
                           "\D3DX9_43.dll") Then
      BarraDeDownload.Value = 0
      ByondAtualizado = "0"
    End If
    ' Ready state needs both flags current and the executable present; the online check after it
    ' can still turn the play button off.
    If ByondAtualizado = "1" And JogoAtualizado = "1" And File.Exists(AppData + "\bin\" + NomeDreamSeeker + ".exe") Then

      Progresso.Text = "Jogo atualizado e pronto"
      BarraDeDownload.Value = 100
      Jogar.Enabled = True
      AtualizarBtn.Visible = False
      AtualizarBtn.Enabled = False
      Reparar.Enabled = True
    End If

    If MsgOffline <> "Servidor Online" Then
      Jogar.Enabled = False
    End If

    If (ByondAtualizado = "0" Or JogoAtualizado = "0") And Atualizando = False Then
      Progresso.Text = "Atualização Disponível"
      AtualizarBtn.Visible = True
      AtualizarBtn.Enabled = True
      Reparar.Enabled = True
    End If
    ' Update was already requested, so downloading starts immediately instead of waiting for
    ' another click.
    If (ByondAtualizado = "0" Or JogoAtualizado = "0") And Atualizando = True Then
      Me.Invoke(New MethodInvoker(AddressOf Me.Atualizar))
    End If

  End Sub

  ''' <summary>
  ''' Starts at most one download: the core when ByondAtualizado is "0", otherwise the game
  ''' resource; the other download is chained from the completion handlers.
  ''' </summary>
  Private Sub Atualizar()
    Dim zip As String = AppData + "\bin.zip"

    ' A leftover bin.zip is removed so DownloadFileAsync writes a fresh copy.
    If File.Exists(zip) Then
      System.IO.File.Delete(zip)
    End If
    'Atualizar bin
    'Baixar Bin
    If ByondAtualizado = "0" Then

      ' Core first: the game resource is only fetched here when the core is current, otherwise
      ' TerminouDownloadBin starts it after extraction.
      Progresso.Text = "Baixando atualizações (Core)"

      Dim wr = New WebClient
      AddHandler wr.DownloadProgressChanged, AddressOf BaixandoBin
      AddHandler wr.DownloadFileCompleted, AddressOf TerminouDownloadBin
      wr.DownloadFileAsync(New Uri(UrlByond), zip)
      SetAttr(zip, vbHidden)

      If Not System.IO.Directory.Exists(AppData + "\bin") Then
        MkDir(AppData + "\bin")
      End If
      Try
        If System.IO.Directory.Exists(AppData + "\bin") Then
          ' Clears top-level files of bin while the download runs; GetFiles without a search
          ' option does not descend into subfolders.
          Dim files As String() = System.IO.Directory.GetFiles(AppData + "\bin", "*.*")
          For i As Integer = 0 To files.Length - 1
            System.IO.File.Delete(files(i))
          Next
        End If
      Catch ex As Exception
        MsgBox("Erro:LN228 Não foi possível atualizar, reinicie seu computador")
        Me.Invoke(New MethodInvoker(AddressOf Me.Close))
      End Try
    End If
    'Atualizar rsc
    If JogoAtualizado = "0" And ByondAtualizado = "1" Then
      ' A stale resource file is deleted before the new one is downloaded into the BYOND cache
      ' folder.
      Progresso.Text = "Baixando atualizações (Jogo)"
      Try
        If File.Exists(System.Environment.GetFolderPath(
                       Environment.SpecialFolder.MyDocuments) + "\BYOND\cache\" + Rsc) Then
          System.IO.File.Delete(System.Environment.GetFolderPath(
                       Environment.SpecialFolder.MyDocuments) + "\BYOND\cache\" + Rsc)
        End If
      Catch ex As Exception
        MsgBox("Erro:LN239 Não foi possível atualizar, reinicie seu computador")
        Me.Invoke(New MethodInvoker(AddressOf Me.Close))
      End Try
      Dim wd = New WebClient
      AddHandler wd.DownloadProgressChanged, AddressOf BaixandoRsc
      AddHandler wd.DownloadFileCompleted, AddressOf TerminouDownloadRsc
      wd.DownloadFileAsync(New Uri(UrlJogo), System.Environment.GetFolderPath(
                           Environment.SpecialFolder.MyDocuments) + "\BYOND\cache\" + Rsc)
    End If

    ' Only true when nothing needed downloading; when a download started, the completion handlers
    ' show this state.
    If JogoAtualizado = "1" And ByondAtualizado = "1" Then

      Progresso.Text = "Atualização Concluída"
      Jogar.Enabled = True
      AtualizarBtn.Visible = False
      AtualizarBtn.Enabled = False
    End If

    If MsgOffline <> "Servidor Online" Then
      Jogar.Enabled = False
    End If

  End Sub

  Private Sub BaixandoDirectX(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)
    Dim BaixadoF As Double = e.BytesReceived
    Dim TodoF As Double = e.TotalBytesToReceive
    Dim Percentagem As Double = BaixadoF / TodoF * 100
    If TodoF > 0 Then BarraDeDownload.Value = CInt(Math.Truncate(Percentagem))
  End Sub

  ''' <summary>
  ''' Same percentage rule, used for the Update.exe download.
  ''' </summary>
  Private Sub BaixandoUpdater(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)
    Dim BaixadoF As Double = e.BytesReceived
    Dim TodoF As Double = e.TotalBytesToReceive
    Dim Percentagem As Double = BaixadoF / TodoF * 100
    If TodoF > 0 Then BarraDeDownload.Value = CInt(Math.Truncate(Percentagem))
  End Sub

  ''' <summary>
  ''' Same percentage rule, used for the bin.zip download.
  ''' </summary>
  Private Sub BaixandoBin(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)
    Dim BaixadoF As Double = e.BytesReceived
    Dim TodoF As Double = e.TotalBytesToReceive
    Dim Percentagem As Double = BaixadoF / TodoF * 100
    If TodoF > 0 Then BarraDeDownload.Value = CInt(Math.Truncate(Percentagem))
  End Sub


  ''' <summary>
  ''' Same percentage rule, used for the game resource download.
  ''' </summary>
  Private Sub BaixandoRsc(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)
    Dim BaixadoF As Double = e.BytesReceived
    Dim TodoF As Double = e.TotalBytesToReceive
    Dim Percentagem As Double = BaixadoF / TodoF * 100
    If TodoF > 0 Then BarraDeDownload.Value = CInt(Math.Truncate(Percentagem))
  End Sub

  ''' <summary>
  ''' Runs when directx.zip finishes: unpacks it, runs DXSETUP.exe, waits for the installer to exit
  ''' and then resumes the normal check chain.
  ''' </summary>
  Private Sub TerminouDownloadDirectX(sender As Object, x As System.ComponentModel.AsyncCompletedEventArgs)
    Dim pasta = AppData + "\directx"

    ' ZipFile.ExtractToDirectory throws if a target file already exists, so the directx folder is
    ' created or emptied of its top-level files before extracting.
    If Not System.IO.Directory.Exists(pasta) Then
      MkDir(AppData + "\directx")
    Else
      Try
        If System.IO.Directory.Exists(pasta) Then
          Dim files As String() = System.IO.Directory.GetFiles(pasta, "*.*")
          For i As Integer = 0 To files.Length - 1
            System.IO.File.Delete(files(i))
          Next
        End If

      Catch ex As Exception
        MsgBox("Erro:LN295 Não foi possível atualizar, reinicie seu computador")
        Me.Invoke(New MethodInvoker(AddressOf Me.Close))
      End Try
    End If

    Dim zip As String = AppData + "\directx.zip"
    ' A failed or cancelled download leaves no usable zip, so the launcher closes instead of
    ' extracting.
    If x.Error IsNot Nothing Then
      MsgBox("Erro:LN99 Não foi possivel instalar o DirectX, reinicie seu computador")
      Me.Invoke(New MethodInvoker(AddressOf Me.Close))
      Exit Sub
    End If
    ZipFile.ExtractToDirectory(zip, pasta)
    If File.Exists(zip) = True Then
      System.IO.File.Delete(zip)
    End If
    MsgBox("Você não tem o DirectX apropriado instalado no seu computador, iremos iniciar o instalador pra você, mantenha o launcher aberto.")
    System.Diagnostics.Process.Start(AppData + "\directx\DXSETUP.exe")

    ' Starts at 1 so the loop body runs at least once; each pass resets it and sets it back to 1
    ' while any process named DXSETUP exists.
    Dim Fechar = 1
    While Fechar = 1
      Fechar = 0
      Dim processos As Process()
      processos = Process.GetProcessesByName("DXSETUP")
      For Each processo As Process In processos
        Fechar = 1
      Next processo
      Progresso.Text = "Aguardando instalação do Direct X"
      ' Waits 100 ms while still pumping messages, so the window stays responsive during the
      ' installation.
      ESPERA(100)
    End While

    ' The background thread only marshals ChecarAtualizacaoLauncher back onto the UI thread
    ' through Invoke, because it touches form controls.
    Dim ThreadChecagem As Thread = New Thread(New ThreadStart(Sub() Me.Invoke(New MethodInvoker(AddressOf Me.ChecarAtualizacaoLauncher))))
    ThreadChecagem.IsBackground = True
    ThreadChecagem.Start()
  End Sub

  Private Sub TerminouDownloadUpdater(sender As Object, x As System.ComponentModel.AsyncCompletedEventArgs)
    ' Spaces become underscores so the name stays inside the single argument passed to Update.exe,
    ' e.g. "Lost Sword" becomes "Lost_Sword" and the argument is "<UrlLauncher>,Lost_Sword".
    Dim NomeSemEspacos As String = Nome.Replace(" ", "_")
    If x.Error IsNot Nothing Then
      MsgBox("Erro:LN145 Não foi possivel atualizar! Favor baixe a nova versão do site do jogo")
      Me.Invoke(New MethodInvoker(AddressOf Me.Close))
      Exit Sub
    End If

    ' Without the downloaded file the launcher check runs again; otherwise Update.exe is started
    ' with the launcher URL and name, and this launcher closes.
    If Not IO.File.Exists(Application.StartupPath + "\Update.exe") Then
      ChecarAtualizacaoLauncher()
    Else
      Process.Start(Application.StartupPath + "\Update.exe", UrlLauncher + "," + NomeSemEspacos)
      Me.Invoke(New MethodInvoker(AddressOf Me.Close))
    End If

  End Sub

  ''' <summary>
  ''' Runs when bin.zip finishes: empties and recreates bin, extracts the archive, records the core
  ''' version and then starts the game download if that is also outdated.
  ''' </summary>
  Private Sub TerminouDownloadBin(sender As Object, x As System.ComponentModel.AsyncCompletedEventArgs)

    Dim zip As String = AppData + "\bin.zip"
    Dim pasta As String = AppData + "\bin"

    Progresso.Text = "Extraindo arquivos"
    ' bin is emptied again because ExtractToDirectory fails on files that already exist.
    Try
      If System.IO.Directory.Exists(AppData + "\bin") Then
        Dim files As String() = System.IO.Directory.GetFiles(AppData + "\bin", "*.*")
        For i As Integer = 0 To files.Length - 1
          System.IO.File.Delete(files(i))
        Next
      End If
    Catch ex As Exception
      MsgBox("Erro:LN354 Não foi possível atualizar, reinicie seu computador")
      Me.Invoke(New MethodInvoker(AddressOf Me.Close))
    End Try

    If Not System.IO.Directory.Exists(AppData + "\bin") Then
      MkDir(AppData + "\bin")
    End If

    ' A failed download or a missing zip closes the launcher before extraction, so VersaoByond.txt
    ' still holds the old version and the next start retries.
    If x.Error IsNot Nothing Or Not IO.File.Exists(zip) Then
      MsgBox("Erro:LN363 Não foi possível atualizar, tente novamente e caso o erro persista baixe a nova versão do site do jogo!")
      Me.Invoke(New MethodInvoker(AddressOf Me.Close))
      Exit Sub
    End If

    ZipFile.ExtractToDirectory(zip, pasta)

    Try
      If File.Exists(zip) = True Then
        System.IO.File.Delete(zip)
      End If
    Catch ex2 As Exception
      MsgBox("Erro:LN364 Não foi possível atualizar, tente novamente e caso o erro persista baixe a nova versão do site do jogo!")
    End Try

    ' The version file is written only after extraction succeeded, keeping it in step with what is
    ' actually installed.
    AtualizarTxtBin()
    ByondAtualizado = "1"

    ' Chained game download; Atualizar skipped it while the core was still outdated.
    If JogoAtualizado = "0" Then
      Progresso.Text = "Baixando atualizações (Jogo)"
      Try
        If File.Exists(System.Environment.GetFolderPath(
                       Environment.SpecialFolder.MyDocuments) + "\BYOND\cache\" + Rsc) Then
          System.IO.File.Delete(System.Environment.GetFolderPath(
                       Environment.SpecialFolder.MyDocuments) + "\BYOND\cache\" + Rsc)
        End If
      Catch ex As Exception
        MsgBox("Erro:LN390 Não foi possível atualizar, reinicie seu computador")
        Me.Invoke(New MethodInvoker(AddressOf Me.Close))
      End Try

      Dim wd = New WebClient
      AddHandler wd.DownloadProgressChanged, AddressOf BaixandoRsc
      AddHandler wd.DownloadFileCompleted, AddressOf TerminouDownloadRsc
      wd.DownloadFileAsync(New Uri(UrlJogo), System.Environment.GetFolderPath(
                           Environment.SpecialFolder.MyDocuments) + "\BYOND\cache\" + Rsc)
    End If

    If JogoAtualizado = "1" And ByondAtualizado = "1" Then

      Progresso.Text = "Atualização Concluída"
      Jogar.Enabled = True
      AtualizarBtn.Visible = False
      AtualizarBtn.Enabled = False
    End If

    If MsgOffline <> "Servidor Online" Then
      Jogar.Enabled = False
    End If

  End Sub

  ''' <summary>
  ''' Runs when the resource download finishes: records the game version, shows the finished state
  ''' when both parts are current and re-enters Atualizar if the core still needs downloading.
  ''' </summary>
  Private Sub TerminouDownloadRsc(sender As Object, x As System.ComponentModel.AsyncCompletedEventArgs)
    If x.Error IsNot Nothing Then
      MsgBox("Erro:LN363 Não foi possível atualizar, tente novamente e caso o erro persista baixe a nova versão do site do jogo!")
      Me.Invoke(New MethodInvoker(AddressOf Me.Close))
      Exit Sub
    End If
    ' The flag is set before the version file is written, and both happen only when the download
    ' reported no error.
    JogoAtualizado = "1"
    AtualizarTxtJogo()

    If JogoAtualizado = "1" And ByondAtualizado = "1" Then
      Progresso.Text = "Atualização Concluída"
      Jogar.Enabled = True
      AtualizarBtn.Visible = False
      AtualizarBtn.Enabled = False
    End If

    If MsgOffline <> "Servidor Online" Then
      Jogar.Enabled = False
    End If
    If ByondAtualizado = "0" Then
      Me.Invoke(New MethodInvoker(AddressOf Me.Atualizar))
    End If
  End Sub

  ''' <summary>
  ''' Busy-waits for INTERVALO milliseconds while calling Application.DoEvents, so clicks and
  ''' repaints are processed during the wait, including other handlers of this form.
  ''' </summary>
  Private Sub ESPERA(INTERVALO As Integer)
    Dim T As New Stopwatch
    T.Start()
    While T.ElapsedMilliseconds < INTERVALO
      Application.DoEvents()
    End While
    T.Stop()

  End Sub

  ''' <summary>
  ''' Decrypts the host list and stores the token at position PosicaoCliente (10) in SiteCliente;
  ''' decryption or Base64 errors are caught and close the launcher.
  ''' </summary>
  Private Sub PegarLinkCliente()
    Try
      'Pegando link do ap com download de patches
      'Decrypt file url
      Dim c As Integer
      Dim DecryptedDownloadUrlHost As String
      Dim cryptTxt = Host
      DecryptedDownloadUrlHost = PasswordDecrypt(cryptTxt, "<HOST_KEY>")

      'Split string based on quotes
      Dim delimiters As Char = Nothing

      Dim delimeterChars() As Char = (delimiters & ControlChars.Quote)
      Dim wordArray As String() = DecryptedDownloadUrlHost.Split(delimeterChars, StringSplitOptions.RemoveEmptyEntries)

      'Use For Each loop over words
      For Each word As String In wordArray
        c = c + 1
        If c = PosicaoCliente Then
          SiteCliente = word
        End If
      Next word

    Catch ex As Exception
      MsgBox("Erro:LN442 Servidor não está respondendo")
      Me.Invoke(New MethodInvoker(AddressOf Me.Close))
    End Try
  End Sub

  ''' <summary>
  ''' Downloads the server list from SiteCliente, decrypts it with KeyDeEncriptacao and fills eight
  ''' fields from the even tokens 2 to 16; tokens past 16 are ignored and missing ones leave the
  ''' fields Nothing.
  ''' </summary>
  Private Sub PegarLinks()
    Try

      'Checando informações Online
      Dim u As WebClient = New WebClient()
      'download hosts file
      Dim d As String = u.DownloadString(SiteCliente)
      'Decrypt file
      Dim DecryptedFileContent As String
      DecryptedFileContent = PasswordDecrypt(d, KeyDeEncriptacao)

      'Split string based on quotes
      Dim delimiters As Char = Nothing
      Dim c As Integer

      Dim delimeterChars() As Char = (delimiters & ControlChars.Quote)
      Dim wordArray As String() = DecryptedFileContent.Split(delimeterChars, StringSplitOptions.RemoveEmptyEntries)
      'Use For Each loop over words
      For Each word As String In wordArray
        c = c + 1
        If c = 2 Then
          VersaoJogo = word
        End If
        If c = 4 Then
          UrlJogo = word
        End If
        If c = 6 Then
          VersaoByond = word
        End If
        If c = 8 Then
          UrlByond = word
        End If
        If c = 10 Then
          VersaoLauncher = word
        End If
        If c = 12 Then
          UrlLauncher = word
        End If
        ' The 14th token is the server status text, shown in OnlineMsg and compared with "Servidor
        ' Online" to enable play.
        If c = 14 Then
          MsgOffline = word
        End If
        If c = 16 Then
          IP = word
        End If
      Next word

    Catch ex As Exception
      MsgBox("Erro:LN485 Servidor não está respondendo")
      Me.Invoke(New MethodInvoker(AddressOf Me.Close))
    End Try

  End Sub

  ''' <summary>
  ''' Stores the server core version in VersaoByond.txt after a successful extraction; Iniciar reads
  ''' it back on the next check.
  ''' </summary>
  Private Sub AtualizarTxtBin()
    Dim Caminho_Byond As String
    Caminho_Byond = AppData + "\VersaoByond.txt"
    If Not IO.File.Exists(Caminho_Byond) Then
      System.IO.File.Create(Caminho_Byond).Close()
      SetAttr(Caminho_Byond, vbHidden)
    End If
    If IO.File.Exists(Caminho_Byond) Then
      Dim fs = New FileStream(Caminho_Byond, FileMode.OpenOrCreate)
      ' OpenOrCreate does not truncate, so without this writing "9" over "10" would leave "90" in
      ' the file.
      fs.SetLength(0)
      Dim writer = New StreamWriter(fs)
      writer.Write(VersaoByond)
      writer.Close()
      fs.Close()
    End If
  End Sub

  ''' <summary>
  ''' Stores the server game version in VersaoJogo.txt once the resource download succeeded.
  ''' </summary>
  Private Sub AtualizarTxtJogo()
    Dim Caminho As String
    Caminho = AppData + "\VersaoJogo.txt"
    If Not IO.File.Exists(Caminho) Then
      System.IO.File.Create(Caminho).Close()
      SetAttr(Caminho, vbHidden)
    End If
    If IO.File.Exists(Caminho) Then
      Dim fs = New FileStream(Caminho, FileMode.OpenOrCreate)
      ' Truncates first for the same reason as in AtualizarTxtBin.
      fs.SetLength(0)
      Dim writer = New StreamWriter(fs)
      writer.Write(VersaoJogo)
      writer.Close()
      fs.Close()
    End If
  End Sub

  ''' <summary>
  ''' Deletes the Update.exe a previous launcher update left next to the executable; called at
  ''' startup and before the launcher closes.
  ''' </summary>
  Private Sub ApagarUpdater()
    Try
      If File.Exists(Application.StartupPath + "\Update.exe") = True Then
        System.IO.File.Delete(Application.StartupPath + "\Update.exe")
      End If
    Catch ex As Exception
      MsgBox("Não foi possível apagar o arquivo Update.exe, reinicie seu computador")
      Me.Invoke(New MethodInvoker(AddressOf Me.Close))
    End Try
  End Sub

  ''' <summary>
  ''' Re-checks that the executable and resource file exist before launching, because they may have
  ''' been removed since the last check.
  ''' </summary>
  Private Sub Jogar_Click(sender As Object, e As EventArgs) Handles Jogar.Click
    If MsgOffline = "Servidor Online" Then

      If Not File.Exists(AppData + "\bin\" + NomeDreamSeeker + ".exe") Then
        ByondAtualizado = "0"
      End If

      If Not File.Exists(System.Environment.GetFolderPath(
                         Environment.SpecialFolder.MyDocuments) + "\BYOND\cache\" + Rsc) Then
        JogoAtualizado = "0"
      End If

      If ByondAtualizado = "1" And JogoAtualizado = "1" Then
        ' The server IP from the list is passed as the only argument to the DreamSeeker
        ' executable.
        System.Diagnostics.Process.Start(AppData + "\bin\" + NomeDreamSeeker + ".exe", IP)
      Else
        MsgBox("Algo deu errado, precisaremos atualizar novamente")
        Jogar.Enabled = False
        ' Starts the repair download and leaves the launcher open; Exit Sub skips the close below.
        Atualizar()
        Exit Sub
      End If
    Else
      ' When offline, the server's message is shown and the launcher still closes below.
      MsgBox(MsgOffline)
    End If
    ApagarUpdater()
    Me.Invoke(New MethodInvoker(AddressOf Me.Close))
  End Sub


  Private Sub Fechar_Click(sender As Object, e As EventArgs) Handles Fechar.Click
    ApagarUpdater()
    Me.Invoke(New MethodInvoker(AddressOf Me.Close))
  End Sub

  Private Sub Facebook_Click(sender As Object, e As EventArgs) Handles Facebook.Click
    OpenUrl("https://social.example/gamepage")
  End Sub

  ''' <summary>
  ''' After confirmation, deletes the downloaded files and runs the normal check chain so they are
  ''' downloaded again.
  ''' </summary>
  Private Sub Reparar_Click(sender As Object, e As EventArgs) Handles Reparar.Click
    Dim response As Integer
    response = MessageBox.Show("Isso irá remover e baixar novamente todos os arquivos do jogo, tem certeza?" _
                                   , "Reparar: confirmação", MessageBoxButtons.YesNo)
    If response = DialogResult.Yes Then

      Progresso.Text = "Reparando"
      Reparar.Enabled = False
      AtualizarBtn.Enabled = False
      Jogar.Enabled = False
      ' Only top-level files of AppData are deleted, including both version files; Iniciar
      ' recreates them holding "1", so both parts count as outdated unless the server version is
      ' itself "1".
      Try
        If System.IO.Directory.Exists(AppData) Then
          Dim files As String() = System.IO.Directory.GetFiles(AppData, "*.*")
          For i As Integer = 0 To files.Length - 1
            System.IO.File.Delete(files(i))
          Next
        End If
      Catch ex As Exception
        MsgBox("Erro:LN555 Não foi possível atualizar, reinicie seu computador")
        Me.Invoke(New MethodInvoker(AddressOf Me.Close))
      End Try
      Dim appkey As Microsoft.Win32.RegistryKey
      appkey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\Dantom\BYOND")
      ' Without that registry key, every top-level file in Documents\BYOND is deleted; with it,
      ' only this game's resource file in the cache is removed.
      If appkey Is Nothing Then

        Try
          If System.IO.Directory.Exists(System.Environment.GetFolderPath(
                       Environment.SpecialFolder.MyDocuments) + "\BYOND") Then
            Dim files As String() = System.IO.Directory.GetFiles(System.Environment.GetFolderPath(
                       Environment.SpecialFolder.MyDocuments) + "\BYOND", "*.*")
            For i As Integer = 0 To files.Length - 1
              System.IO.File.Delete(files(i))
            Next
          End If
        Catch ex As Exception
          MsgBox("Erro:LN570 Não foi possível atualizar, reinicie seu computador")
          Me.Invoke(New MethodInvoker(AddressOf Me.Close))
        End Try

      Else
        Try
          If File.Exists(System.Environment.GetFolderPath(
                       Environment.SpecialFolder.MyDocuments) + "\BYOND\cache\" + Rsc) Then
            System.IO.File.Delete(System.Environment.GetFolderPath(
                       Environment.SpecialFolder.MyDocuments) + "\BYOND\cache\" + Rsc)
          End If
        Catch ex As Exception
          MsgBox("Erro:LN580 Não foi possível atualizar, reinicie seu computador")
          Me.Invoke(New MethodInvoker(AddressOf Me.Close))
        End Try
      End If

      Progresso.Text = "Reparo Completo"
      ESPERA(2000)
      Progresso.Text = "Checando Atualizações"

      ' If the update button was never pressed this only shows the update-available state, and the
      ' user must click it to download.
      Me.Invoke(New MethodInvoker(AddressOf Me.ChecarAtualizacaoLauncher))

    End If
  End Sub

  ''' <summary>
  ''' Sets the flag first so the check it triggers downloads instead of only offering the update;
  ''' the button stays disabled to avoid a second concurrent chain.
  ''' </summary>
  Private Sub AtualizarBtn_Click(sender As Object, e As EventArgs) Handles AtualizarBtn.Click
    Atualizando = True
    AtualizarBtn.Enabled = False
    Me.Invoke(New MethodInvoker(AddressOf Me.ChecarAtualizacaoLauncher))
  End Sub

  Private Sub Discord_Click(sender As Object, e As EventArgs) Handles Discord.Click
    OpenUrl("https://chat.example/invite")
  End Sub
  Private Sub SiteBtn_Click(sender As Object, e As EventArgs) Handles SiteBtn.Click
    OpenUrl("http://game.example/home/")
  End Sub

  ''' <summary>
  ''' Process.Start with a URL hands it to the default browser.
  ''' </summary>
  Private Sub OpenUrl(ByVal p1 As String)
    Process.Start(p1)
  End Sub

  Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
    docComplete = True
  End Sub

  Private Sub WebBrowser1_Navigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
    ' The first page load is allowed in the control; every later navigation opens externally and
    ' is cancelled here.
    If docComplete = True Then
      OpenUrl(e.Url.ToString)
      e.Cancel = True
    End If
  End Sub

  ''' <summary>
  ''' Inverse of PasswordDecrypt: UTF-16 text encrypted with AES and returned as Base64.
  ''' </summary>
  Private Shared Function PasswordEncrypt(ByVal inText As String, ByVal key As String) As String
    Dim bytes() As Byte = System.Text.Encoding.Unicode.GetBytes(inText)
    Using Aes As System.Security.Cryptography.Aes = System.Security.Cryptography.Aes.Create()
      ' Key and IV both come from one PBKDF2 stream built from the passphrase and a fixed salt;
      ' they must be taken in the same order (32 key bytes, then 16 IV bytes) as in
      ' PasswordDecrypt.
      Dim keyDerivation As New System.Security.Cryptography.Rfc2898DeriveBytes(key,
            System.Text.Encoding.ASCII.GetBytes("<SALT_PLACEHOLDER>"))
      Aes.Key = keyDerivation.GetBytes(32)
      Aes.IV = keyDerivation.GetBytes(16)
      Using mstrm As New System.IO.MemoryStream
        Using cstrm As New System.Security.Cryptography.CryptoStream _
              (mstrm, Aes.CreateEncryptor, System.Security.Cryptography.CryptoStreamMode.Write)
          cstrm.Write(bytes, 0, bytes.Length)
          cstrm.Close()
        End Using
        ' Closing the CryptoStream first flushes the final padded block into the memory stream
        ' before its bytes are read.
        inText = Convert.ToBase64String(mstrm.ToArray)
      End Using
    End Using
    Return inText
  End Function

  Private Shared Function PasswordDecrypt(ByVal cryptTxt As String, ByVal key As String) As String
    Dim bytes() As Byte
    ' Base64 never contains spaces, so each one is turned back into '+', the character URL form
    ' encoding turns into a space.
    cryptTxt = cryptTxt.Replace(" ", "+")
    bytes = Convert.FromBase64String(cryptTxt)
    Using Aes As System.Security.Cryptography.Aes = System.Security.Cryptography.Aes.Create()
      Dim keyDerivation As New System.Security.Cryptography.Rfc2898DeriveBytes(key,
                    System.Text.Encoding.ASCII.GetBytes("<SALT_PLACEHOLDER>"))
      ' Same derivation order as PasswordEncrypt; a wrong key or salt gives wrong bytes and
      ' usually a padding CryptographicException when the stream closes.
      Aes.Key = keyDerivation.GetBytes(32)
      Aes.IV = keyDerivation.GetBytes(16)
      Using mstrm As New System.IO.MemoryStream
        Using cstrm As New System.Security.Cryptography.CryptoStream _
              (mstrm, Aes.CreateDecryptor, System.Security.Cryptography.CryptoStreamMode.Write)
          cstrm.Write(bytes, 0, bytes.Length)
          cstrm.Close()
        End Using
        ' The plaintext is read as UTF-16, matching Encoding.Unicode in PasswordEncrypt.
        cryptTxt = System.Text.Encoding.Unicode.GetString(mstrm.ToArray)
      End Using
    End Using
    Return cryptTxt
  End Function


End Class
