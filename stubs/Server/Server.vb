' Stand-in for the launcher's config and download server. It serves a data folder on 127.0.0.1 only:
' hosts.txt and cliente.txt, the two lists, as /hosts and /cliente, encrypted as they are served with the
' keys Form1 reads them with (through Form1's own PasswordEncrypt); a folder X as /X.zip; any other file as it is.
' Usage: Server PORT DATA_FOLDER

Public Module Server
  ReadOnly Chaves As New Dictionary(Of String, String) From {{"hosts", "<HOST_KEY>"}, {"cliente", "<CONFIG_KEY>"}}

  Sub Main(args As String())
    Iniciar(Integer.Parse(args(0)), args(1))
    Console.WriteLine("Serving " & args(1) & " at http://127.0.0.1:" & args(0) & "/")
    Thread.Sleep(Timeout.Infinite)
  End Sub

  Public Function Iniciar(porta As Integer, pasta As String) As HttpListener
    Dim ouvinte As New HttpListener()
    ouvinte.Prefixes.Add("http://127.0.0.1:" & porta & "/")
    ouvinte.Start()
    Dim servir As New Thread(
      Sub()
        Try
          While True
            Dim contexto = ouvinte.GetContext()
            Try
              Responder(contexto, pasta)
            Catch ex As IOException ' the launcher dropped a download
            End Try
          End While
        Catch ex As HttpListenerException ' closed
        End Try
      End Sub)
    servir.IsBackground = True
    servir.Start()
    Return ouvinte
  End Function

  Private Sub Responder(contexto As HttpListenerContext, pasta As String)
    Dim nome = Uri.UnescapeDataString(contexto.Request.Url.AbsolutePath.TrimStart("/"c))
    Dim caminho = Path.Combine(pasta, nome)
    Dim corpo As Byte() = Nothing
    If Chaves.ContainsKey(nome) AndAlso File.Exists(caminho & ".txt") Then
      Dim encriptar = GetType(TLS.Form1).GetMethod("PasswordEncrypt", BindingFlags.NonPublic Or BindingFlags.Static)
      corpo = Text.Encoding.ASCII.GetBytes(encriptar.Invoke(Nothing, {File.ReadAllText(caminho & ".txt"), Chaves(nome)}))
    ElseIf File.Exists(caminho) Then
      corpo = File.ReadAllBytes(caminho)
    ElseIf nome.EndsWith(".zip") AndAlso Directory.Exists(Path.ChangeExtension(caminho, Nothing)) Then
      Dim zip = Path.GetTempFileName()
      File.Delete(zip)
      ZipFile.CreateFromDirectory(Path.ChangeExtension(caminho, Nothing), zip)
      corpo = File.ReadAllBytes(zip)
      File.Delete(zip)
    End If
    If corpo Is Nothing Then
      contexto.Response.StatusCode = 404
    Else
      contexto.Response.ContentLength64 = corpo.Length
      contexto.Response.OutputStream.Write(corpo, 0, corpo.Length)
    End If
    contexto.Response.Close()
  End Sub
End Module
