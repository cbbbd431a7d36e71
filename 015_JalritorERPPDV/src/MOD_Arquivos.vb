Imports System.Net
Imports System.IO
Imports System.ComponentModel
Imports ICSharpCode.SharpZipLib.Zip
''' <summary>
''' Zip, gzip and FTP/HTTP transfer helpers. Most of them return a message string instead of
''' throwing.
''' </summary>
Public Class MOD_Arquivos

    Public DownloadEmProcesso As Boolean = False
    Public DownloadConcluido As Boolean = False
    Dim wc As New WebClient
    Private ErroDownload As Exception = Nothing
    ''' <summary>
    ''' DownloadViaHTTP replaces PB and lblMSN with the caller's controls, so the progress callbacks
    ''' update those controls.
    ''' </summary>
    Public PB As New ProgressBar
    Public lblMSN As New Label
    ''' <summary>
    ''' Returns "" on success, or "Erro:" plus the message and the last entry deleted.
    ''' </summary>
    Public Function CompactaZip(ArquivoDestino As String, PastaOrigem As String, Subdiretorios As Boolean, FiltroArquivo As String, FiltroDiretorio As String, Optional Excecao As String = "") As String
        Dim Erro As String = ""
        Dim Retorno As String = ""
        Dim NomeArquivo As String = ""
        Try
            Dim z As New FastZip() 'classe responsavel por compactar
            z.CreateZip(ArquivoDestino, PastaOrigem, Subdiretorios, FiltroArquivo, FiltroDiretorio)

            ' Excecao is a ";"-separated list of patterns, and empty pieces are skipped. Matching
            ' entries are deleted from the finished zip in a second pass.
            If Excecao <> "" Then

                Dim tmpExcecao As String = Excecao
                Dim VExcecao() = Split(tmpExcecao, ";")

                Dim Zp As ZipFile 'classe responsavel por pesquisar pela coleção de arquivos

                'abre o arquivo zip para edição
                Zp = New ZipFile(ArquivoDestino)
                Try
                Zp.BeginUpdate() 'começa a pesquisa

                Dim Achou As Boolean = False
                For j = 0 To Zp.Count - 1 'começa a pesquisar as coleções de arquivos
                    For i = 0 To VExcecao.Length - 1 'inicia-se o loop para achar o nome do arquivo
                        If VExcecao(i) <> "" Then 'quando a lista for diferente de 'vazio' ou seja, tiver algum arquivo registrado

                            Achou = False 'conficiona o achou como 'falso'

                            ' A pattern that starts with "." is compared, ignoring case, with
                            ' everything from the first dot of the entry name to its end. For
                            ' example, "backup.tar.gz" yields ".TAR.GZ", so ".gz" does not match
                            ' it.
                            If InStr(VExcecao(i), ".") = 1 Then
                                'achou ponto "." começando a excecao.
                                ' Identificar pela terminação do arquivo. "Ex: .exe .txt .mp3 ... Etc"

                                If InStr(Zp.EntryByIndex(j).Name, ".") > 0 AndAlso Mid(UCase(Zp.EntryByIndex(j).Name), InStr(UCase(Zp.EntryByIndex(j).Name), ".")) = UCase(VExcecao(i)) Then 'final do arquivo
                                    Achou = True ' 'BANDEIRADA!!' o arquivo é igual portanto deverá ser excluido é confirmado('True')
                                End If

                            Else
                                ' Any other pattern matches anywhere in the full entry path,
                                ' ignoring case. For example, "log" matches "Logs/a.txt".
                                If InStr(UCase(Zp.EntryByIndex(j).Name), UCase(VExcecao(i))) > 0 Then 'arquivo no meio
                                    Achou = True 'Se encontrou o NOME DO ARQUIVO Retorna 'verdadeiro'
                                End If
                            End If

                            If Achou = True Then 'Se encontrou exclui o arquivo como 'verdadeiro'
                                NomeArquivo = Zp.EntryByIndex(j).Name
                                Zp.Delete(Zp.EntryByIndex(j).Name)
                                Exit For
                            End If

                        End If
                    Next
                Next

                ' The deletions are written to the file only on CommitUpdate.
                Zp.CommitUpdate()
                Finally
                    Zp.Close()
                End Try

            End If

        Catch ex As Exception
            Erro = "Erro:" & ex.Message & " - " & NomeArquivo
            Return Erro
        End Try
        Retorno = ""
        Return Retorno
    End Function

    ''' <summary>
    ''' Returns "Arquivo Descompactado com sucesso!" on success; every failure message starts with
    ''' "Erro".
    ''' </summary>
    Public Function DescompactaZIP(ByVal Arquivo As String, LocalDestino As String) As String
        Dim Z As ZipFile
        Dim Pasta As String

        Try
            Z = New ZipFile(Arquivo) 'abre o arquivo zip

            'define que a pasta de destino
            If Not Mid(LocalDestino, Len(LocalDestino), 1) = "\" Then
                ' The trailing backslash lets folder paths below be built by plain concatenation.
                LocalDestino = LocalDestino & "\"
            End If
        Catch ex As Exception
            Return "Erro Ao Descompactar o arquivo ZIP: " & ex.Message
        End Try

        'varre o conteudo do ZIP buscando pastas 
        'e criando na pasta destino
        Try
            ' Every entry is checked before any folder is created or file extracted, so a rejected
            ' archive writes nothing.
            Dim EntradaInvalida As String = EntradaForaDoDestino(Arquivo, LocalDestino)
            If EntradaInvalida <> "" Then
                Z.Close()
                Return "Erro Ao Descompactar o arquivo ZIP: caminho inválido - " & EntradaInvalida
            End If
            For i = 0 To Z.Count - 1
                If InStr(Z.EntryByIndex(i).Name, "/") Then
                    ' Takes the entry path before the file name and converts it to Windows
                    ' separators. For example, "docs/sub/a.txt" gives LocalDestino & "docs\sub\".
                    Pasta = LocalDestino &
                    Replace(Mid(Z.EntryByIndex(i).Name, 1,
                    InStrRev(Z.EntryByIndex(i).Name, My.Computer.FileSystem.GetName(Z.EntryByIndex(i).Name)) - 1), "/", "\")

                    If Not IO.Directory.Exists(Pasta) Then
                        IO.Directory.CreateDirectory(Pasta)
                    End If
                End If
            Next
            Z.Close()
        Catch ex As Exception
            Z.Close()
            Return "Erro Ao Descompactar o arquivo ZIP: " & ex.Message
        End Try


        'descompacta todo o conteudo do ZIP
        Try
            Dim z2 As New FastZip()
            ' ".*" is a regular expression filter that matches every entry.
            z2.ExtractZip(Arquivo, LocalDestino, ".*")
        Catch ex As Exception
            Return "Erro Ao Descompactar o arquivo ZIP: " & ex.Message
        End Try
        Return "Arquivo Descompactado com sucesso!"
    End Function

    ''' <summary>
    ''' Returns "" on success and an "Erro"-prefixed message otherwise.
    ''' </summary>
    Public Function UnzipFile(arquivoOrigem As String, diretorioDestino As String) As String
        Try
            Dim EntradaInvalida As String = EntradaForaDoDestino(arquivoOrigem, diretorioDestino)
            If EntradaInvalida <> "" Then
                Return "Erro: caminho inválido - " & EntradaInvalida
            End If
            Dim fz As ICSharpCode.SharpZipLib.Zip.FastZip = New ICSharpCode.SharpZipLib.Zip.FastZip
            fz.ExtractZip(arquivoOrigem, diretorioDestino, ".*")
            Return ""
        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try
    End Function

    'retorna o nome da primeira entrada do ZIP que ficaria fora da pasta de destino, ou "" se todas ficam dentro
    Private Function EntradaForaDoDestino(Arquivo As String, Destino As String) As String
        ' An empty destination means the current directory.
        Dim Base As String = Path.GetFullPath(If(Destino = "", ".", Destino))
        ' The trailing separator stops a sibling such as "C:\dest2" from passing a StartsWith
        ' check against "C:\dest".
        If Not Base.EndsWith("\") Then Base &= "\"
        Using Zf As New ZipFile(Arquivo)
            For Each Entrada As ZipEntry In Zf
                ' GetFullPath collapses ".." segments. For example, "../x.txt" under "C:\App\Upd\"
                ' resolves to "C:\App\x.txt", and that entry name is returned.
                Dim Caminho As String = Path.GetFullPath(Path.Combine(Base, Entrada.Name.Replace("/", "\")))
                If Not Caminho.StartsWith(Base, StringComparison.OrdinalIgnoreCase) Then
                    Return Entrada.Name
                End If
            Next
        End Using
        Return ""
    End Function


    Public Function DownloadViaFTP(arquivoFonte As String, userName As String, password As String, Optional msn As Label = Nothing, Optional PBForm As ProgressBar = Nothing, Optional ServidorProxy As String = "", Optional PortaProxy As String = "", Optional UserProxy As String = "", Optional SenhaProxy As String = "", Optional DominioProxy As String = "") As String
        ' Placeholder controls let the loop update the label and bar without null checks.
        If msn Is Nothing Then
            msn = New Label
        End If
        If PBForm Is Nothing Then
            PBForm = New ProgressBar
        End If
        Dim Msg As String
        Msg = msn.Text

        Dim arr(4095) As Byte
        Dim intTotCount As Integer = 0
        Dim intCount As Integer
        Dim ftpRequest As System.Net.FtpWebRequest
        Dim ftpResponse As System.Net.FtpWebResponse
        Dim ftpStream As System.IO.Stream
        Dim fileStream As System.IO.FileStream

        'define o nome do arquivo local
        Dim localFile As String = My.Application.Info.DirectoryPath & "\Download"
        If Directory.Exists(localFile) Then

        Else
            Directory.CreateDirectory(localFile)
        End If
        ' The file is saved as <app folder>\Download\<remote file name>. FileMode.Create
        ' overwrites an existing copy.
        localFile = My.Computer.FileSystem.CombinePath(localFile, My.Computer.FileSystem.GetName(arquivoFonte))

        'tenta fazer a conexão FTP
        Try
            'determina o arquivo remoto e suas credenciais FTP
            ftpRequest = CType(System.Net.WebRequest.Create(New Uri(arquivoFonte)), System.Net.FtpWebRequest)
            ftpRequest.Credentials = New System.Net.NetworkCredential(userName, password)
            ftpRequest.KeepAlive = False

            'especifica o tipo de transferencia
            ftpRequest.UseBinary = True

            'notifica o servidor sobre o tipo de comando
            ftpRequest.Method = System.Net.WebRequestMethods.Ftp.DownloadFile

            If ServidorProxy <> "" Then
                ' The proxy is given as "server:port". The True argument bypasses the proxy for
                ' local addresses.
                Dim PxCust As New System.Net.WebProxy(ServidorProxy & ":" & PortaProxy, True)
                PxCust.Credentials = New System.Net.NetworkCredential(UserProxy, SenhaProxy, DominioProxy)
                ftpRequest.Proxy = PxCust
            End If

            'Pega o arquivo vai pegar o arquivo remoto
            'Para o download do arquivo
            ftpResponse = ftpRequest.GetResponse
            ftpStream = ftpResponse.GetResponseStream

            'Cria o arquivo local
            fileStream = New System.IO.FileStream(localFile, System.IO.FileMode.Create)

            Do
                msn.Text = Msg & " [" & intTotCount & "]"
                ' The total size is not known, so the bar cycles. It steps by 4 and drops back to
                ' 1 once it passes 90, so it never reaches 100 until the end.
                If PBForm.Value > 90 Then
                    PBForm.Value = 1
                Else
                    PBForm.Value += 4
                End If
                ' Lets the form repaint during the blocking reads on the UI thread.
                Application.DoEvents()

                'lê a cada 4096 bytes
                intCount = ftpStream.Read(arr, 0, arr.Length)
                ' Counts in KB, so each full 4096-byte block adds 4. The final read returns 0,
                ' writes nothing and ends the loop.
                intTotCount += intCount / 1024
                'Grava o arquivo
                fileStream.Write(arr, 0, intCount)
            Loop While intCount <> 0
            PBForm.Value = 100

        Catch ex As Exception
            FechaSemErro(fileStream)
            FechaSemErro(ftpStream)
            FechaSemErro(ftpResponse)
            Return "Erro durante a realização do FTP: " & ex.Message
        End Try

        'fecha as streams
        ftpStream.Close()
        fileStream.Flush()
        fileStream.Close()
        ftpResponse.Close()

        Return "Download completo!"

    End Function

    Public Function DownloadViaHTTP(arquivoFonte As String, Optional msn As Label = Nothing, Optional PBForm As ProgressBar = Nothing, Optional ServidorProxy As String = "", Optional PortaProxy As String = "", Optional UserProxy As String = "", Optional SenhaProxy As String = "", Optional DominioProxy As String = "") As String
        If msn Is Nothing Then
            msn = New Label
        End If
        If PBForm Is Nothing Then
            PBForm = New ProgressBar
        End If
        PB = PBForm
        lblMSN = msn
        Dim Msg As String
        Msg = msn.Text

        'define o nome do arquivo local
        Dim localFile As String = My.Application.Info.DirectoryPath
        ' Removes "\Old_Version" from the application path, so the file lands in the main folder's
        ' Download directory.
        localFile = localFile.Replace("\Old_Version", "") & "\Download"
        If Directory.Exists(localFile) Then

        Else
            Directory.CreateDirectory(localFile)
        End If
        localFile = My.Computer.FileSystem.CombinePath(localFile, My.Computer.FileSystem.GetName(arquivoFonte))

        'Iniciar o download
        Dim fileURL As System.Uri
        Try
            'cria o objeto WebClient
            wc = New System.Net.WebClient()


            If ServidorProxy <> "" Then
                Dim PxCust As New System.Net.WebProxy(ServidorProxy & ":" & PortaProxy, True)
                PxCust.Credentials = New System.Net.NetworkCredential(UserProxy, SenhaProxy, DominioProxy)
                wc.Proxy = PxCust
            End If

            'define o arquivo a ser baixado
            fileURL = New System.Uri(arquivoFonte)

            'Faz o download copiando diretamente para o arquivo local
            DownloadEmProcesso = False
            ' Both flags are reset so that a previous download cannot satisfy the wait loop below.
            DownloadConcluido = False
            ErroDownload = Nothing
            wc.DownloadFileAsync(fileURL, localFile) ' coloquei asincrono

            'Associa eventos para capturar progresso e saber quando termina
            AddHandler wc.DownloadProgressChanged, AddressOf DownloadProgressChangedCallback
            AddHandler wc.DownloadFileCompleted, AddressOf DownloadFileCompletedCallback

        Catch ex As Exception
            DownloadEmProcesso = False
            'Se deu erro nao sera possivel acompahar o progresso e o término do download,
            'pois são associados à classe WebClient e como ela deu um estouro aqui, todo o resto falha.
            Return "Erro durante a realização do Download: " & ex.Message
        End Try

        'Se tudo correu bem, o download se processa em segundo plano. 
        'Vamos esperar que ele termine para liberar o programa
        Do
            'apenas libera a fila de processos da máquina para fazer alguma outra coisa, no caso, esperar terminar o Download
            Application.DoEvents()
        Loop Until DownloadConcluido

        If ErroDownload IsNot Nothing Then
            Return "Erro durante a realização do Download: " & ErroDownload.Message
        End If

        Return "Download completo!"
    End Function
    ''' <summary>
    ''' Sizes are shown in whole KB, for example 1536 bytes gives 2. An unknown total (-1) is shown
    ''' as 0.
    ''' </summary>
    Private Sub DownloadProgressChangedCallback(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)
        DownloadEmProcesso = True
        PB.Value = e.ProgressPercentage
        Dim BytesReceived As Integer
        If e.BytesReceived > 0 Then BytesReceived = e.BytesReceived / 1024
        Dim TotalBytesToReceive As Integer
        If e.TotalBytesToReceive > 0 Then TotalBytesToReceive = e.TotalBytesToReceive / 1024
        lblMSN.Text = BytesReceived & " / " & TotalBytesToReceive & "   (" & e.ProgressPercentage & "%)"
    End Sub

    Private Sub DownloadFileCompletedCallback(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
        'Libera para poder continuar
        RemoveHandler wc.DownloadProgressChanged, AddressOf DownloadProgressChangedCallback
        RemoveHandler wc.DownloadFileCompleted, AddressOf DownloadFileCompletedCallback
        ' DownloadConcluido is set when the download ends, with or without progress events. The
        ' wait loop in DownloadViaHTTP returns only then.
        ErroDownload = e.Error
        DownloadConcluido = True
    End Sub

    Public Function UploadViaFTP(arquivoLocal As String, arquivoRemoto As String, userName As String, password As String, Optional msn As Label = Nothing) As String
        If msn Is Nothing Then
            msn = New Label
        End If
        Dim Msg As String
        Msg = msn.Text

        'define um buffer de 4kb
        Dim arr(4095) As Byte
        Dim intTotCount As Integer
        Dim intCount As Integer

        msn.Text = Msg & " [Upando... Aguarde]"
        Application.DoEvents()
        'tenta fazer o upload do arquivo
        Dim ftpStream As System.IO.Stream = Nothing
        Dim fs As System.IO.FileStream = Nothing
        Try
            Dim ftpRequest As System.Net.FtpWebRequest
            Dim Tamanho As Integer

            'determina a conexão FTP
            ftpRequest = CType(System.Net.WebRequest.Create(New Uri(arquivoRemoto)), System.Net.FtpWebRequest)
            ftpRequest.Credentials = New System.Net.NetworkCredential(userName, password)
            ftpRequest.KeepAlive = False

            'seta o tipo de upload como BINARY
            ftpRequest.UseBinary = True
            ' With no proxy, the request goes straight to the server.
            ftpRequest.Proxy = Nothing

            'notifica o servidor de FTP, que vai iniciar um upload
            ftpRequest.Method = System.Net.WebRequestMethods.Ftp.UploadFile

            'abre o arquivo local para transferência
            fs = New System.IO.FileStream(arquivoLocal, System.IO.FileMode.Open)

            'Upa o conteudo do arquivo local para o servidor de FTP
            Tamanho = fs.Length / 1024

            ftpStream = ftpRequest.GetRequestStream

            Do
                msn.Text = Msg & " [" & intTotCount & "/" & Tamanho & "]"
                Application.DoEvents()
                'lê a cada 4kb
                intCount = fs.Read(arr, 0, arr.Length)
                intTotCount += intCount / 1024
                'escreve o arquivo
                ftpStream.Write(arr, 0, intCount)
            Loop While intCount <> 0

            'fecha as streams
            ftpStream.Close()
            fs.Flush()
            fs.Close()

            'Libera o request
            ftpRequest = Nothing
        Catch ex As Exception
            FechaSemErro(fs)
            FechaSemErro(ftpStream)
            msn.Text = Msg & " " & "Erro: " & ex.Message
            Application.DoEvents()
            'cairá no exception se algo falhar
            Return "Erro durante a realização do FTP: " & ex.Message
        End Try
        msn.Text = Msg & " " & "Upload Concluído"
        Application.DoEvents()
        Return "Upload completo!"

    End Function

    ''' <summary>
    ''' Gzips a single file. Errors are shown in a message box and nothing is returned to the
    ''' caller.
    ''' </summary>
    Sub compactaArquivo(arquivoOrigem As String, arquivoDestino As String)
        Dim fsLeitura As IO.FileStream = Nothing
        Dim fsGravacao As IO.FileStream = Nothing
        Dim zipStream As System.IO.Compression.GZipStream = Nothing
        Try
            fsLeitura = New IO.FileStream(arquivoOrigem, IO.FileMode.Open, IO.FileAccess.Read)

            fsGravacao = New IO.FileStream(arquivoDestino, IO.FileMode.Create, IO.FileAccess.Write)
            ' leaveOpen is True, so closing zipStream does not close fsGravacao; fsGravacao is
            ' closed separately.
            zipStream = New System.IO.Compression.GZipStream(fsGravacao, IO.Compression.CompressionMode.Compress, True)


            Dim buffer(4096) As Byte
            Dim byteslidos As Integer
            byteslidos = fsLeitura.Read(buffer, 0, 4096)


            While byteslidos > 0

                zipStream.Write(buffer, 0, byteslidos)
                byteslidos = fsLeitura.Read(buffer, 0, 4096)

            End While
            fsLeitura.Close()
            ' zipStream must be closed before fsGravacao, because closing the gzip stream writes
            ' its final block and trailer.
            zipStream.Close()
            fsGravacao.Close()
        Catch ex As Exception
            FechaSemErro(fsLeitura)
            FechaSemErro(zipStream)
            FechaSemErro(fsGravacao)
            MsgBox(ex.Message)
        End Try
    End Sub

    Sub descompactaArquivo(arquivoOrigem As String, arquivoDestino As String)
        Dim fsLeitura As IO.FileStream = Nothing
        Dim fsGravacao As IO.FileStream = Nothing
        Dim zipStream As System.IO.Compression.GZipStream = Nothing
        Try
            fsLeitura = New IO.FileStream(arquivoOrigem, IO.FileMode.Open, IO.FileAccess.Read)
            fsGravacao = New IO.FileStream(arquivoDestino, IO.FileMode.Create, IO.FileAccess.Write)
            ' leaveOpen is True, so fsLeitura is still closed on its own.
            zipStream = New System.IO.Compression.GZipStream(fsLeitura, IO.Compression.CompressionMode.Decompress, True)
            Dim buffer(4096) As Byte
            Dim byteslidos As Integer
            byteslidos = zipStream.Read(buffer, 0, 4096)
            While byteslidos > 0
                fsGravacao.Write(buffer, 0, byteslidos)
                byteslidos = zipStream.Read(buffer, 0, 4096)
            End While
            fsLeitura.Close()
            zipStream.Close()
            fsGravacao.Close()
        Catch ex As Exception
            FechaSemErro(zipStream)
            FechaSemErro(fsLeitura)
            FechaSemErro(fsGravacao)
            MsgBox(ex.Message)
        End Try
    End Sub

    'fecha o objeto ignorando erros no fechamento
    Private Sub FechaSemErro(Obj As IDisposable)
        Try
            If Obj IsNot Nothing Then Obj.Dispose()
        Catch
        End Try
    End Sub
End Class
