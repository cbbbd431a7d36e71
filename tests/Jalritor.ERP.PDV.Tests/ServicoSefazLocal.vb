''' <summary>
''' The state's NFC-e web services on this machine, as the MDF-e tests' ServicoFiscalLocal: the
''' process's way out (WebRequest.DefaultWebProxy) becomes a proxy here that opens each tunnel to
''' itself and answers as the host asked for, over TLS with a certificate of a test authority that
''' this process's Mono trust store holds (XDG_CONFIG_HOME points at a temporary folder; set before
''' the process's first TLS connection). Every request body is recorded and answered by the
''' function the test gives (request body in, SOAP answer out).
''' </summary>
Public NotInheritable Class ServicoSefazLocal
    Implements IDisposable

    Private Shared ReadOnly Aleatorio As New Org.BouncyCastle.Security.SecureRandom()
    Private Shared ReadOnly NomeAutoridade As New Org.BouncyCastle.Asn1.X509.X509Name("CN=autoridade de teste")
    Private Shared ReadOnly ChavesAutoridade As Org.BouncyCastle.Crypto.AsymmetricCipherKeyPair = Chaves()

    Shared Sub New()
        Dim Pasta = Path.Combine(Path.GetTempPath(), "mono_confianca_" & Guid.NewGuid().ToString("N"))
        Dim Confianca = Path.Combine(Pasta, ".mono", "new-certs", "Trust")
        Directory.CreateDirectory(Confianca)
        ' Mono's TLS looks certificates up by OpenSSL's subject hash: the first four bytes
        ' (little-endian) of the SHA-1 of the name's canonical form, which for one lower-case
        ' UTF8String CN is its DER encoding without the outer SEQUENCE header.
        Dim Nome = NomeAutoridade.GetEncoded()
        Dim Resumo = Security.Cryptography.SHA1.Create().ComputeHash(Nome, 2, Nome.Length - 2)
        Dim Hash = CUInt(Resumo(0)) Or CUInt(Resumo(1)) << 8 Or CUInt(Resumo(2)) << 16 Or CUInt(Resumo(3)) << 24
        File.WriteAllText(Path.Combine(Confianca, Hash.ToString("x8") & ".0"),
                          "-----BEGIN CERTIFICATE-----" & vbLf & Convert.ToBase64String(Gerar(NomeAutoridade, ChavesAutoridade.Public, Nothing).GetEncoded(), Base64FormattingOptions.InsertLineBreaks) & vbLf & "-----END CERTIFICATE-----" & vbLf)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Pasta)
    End Sub

    Private ReadOnly Escuta As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
    Private ReadOnly ProxyAnterior As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
    Private ReadOnly Resposta As Func(Of String, String)
    Public ReadOnly Pedidos As New List(Of String)

    Public Sub New(Resposta As Func(Of String, String))
        Me.Resposta = Resposta
        Escuta.Start()
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:" & CType(Escuta.LocalEndpoint, Net.IPEndPoint).Port)
        Threading.Tasks.Task.Run(AddressOf Aceitar)
    End Sub

    ''' <summary>Wraps an answer body in a SOAP 1.2 envelope.</summary>
    Public Shared Function Envelope(Corpo As String) As String
        Return "<soap:Envelope xmlns:soap=""http://www.w3.org/2003/05/soap-envelope""><soap:Body>" & Corpo & "</soap:Body></soap:Envelope>"
    End Function

    Private Sub Aceitar()
        Do
            Dim Cliente As Net.Sockets.TcpClient
            Try
                Cliente = Escuta.AcceptTcpClient()
            Catch ex As Exception
                Return
            End Try
            Threading.Tasks.Task.Run(Sub()
                         Try
                             Using Cliente
                                 Atender(Cliente.GetStream())
                             End Using
                         Catch ex As Exception
                         End Try
                     End Sub)
        Loop
    End Sub

    Private Sub Atender(Fluxo As Stream)
        Dim Host = Cabecalho(Fluxo).Split(" "c)(1).Split(":"c)(0)
        Escrever(Fluxo, "HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
        Using Tls As New Net.Security.SslStream(Fluxo)
            Tls.AuthenticateAsServer(Certificado(Host), False, Security.Authentication.SslProtocols.Tls12, False)
            Dim Tamanho = 0
            For Each Linha In Cabecalho(Tls).Split({vbCrLf}, StringSplitOptions.None)
                If Linha.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then Tamanho = CInt(Linha.Substring(15).Trim())
            Next
            Dim Corpo(Tamanho - 1) As Byte
            Dim Lidos = 0
            While Lidos < Tamanho
                Lidos += Tls.Read(Corpo, Lidos, Tamanho - Lidos)
            End While
            Dim Pedido = Text.Encoding.UTF8.GetString(Corpo)
            SyncLock Pedidos
                Pedidos.Add(Pedido)
            End SyncLock
            Dim Bytes = Text.Encoding.UTF8.GetBytes(Resposta(Pedido))
            Escrever(Tls, "HTTP/1.1 200 OK" & vbCrLf & "Content-Type: application/soap+xml; charset=utf-8" & vbCrLf & "Content-Length: " & Bytes.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
            Tls.Write(Bytes, 0, Bytes.Length)
            Tls.Flush()
        End Using
    End Sub

    Private Shared Function Cabecalho(Fluxo As Stream) As String
        Dim Texto As New Text.StringBuilder
        While Not Texto.ToString().EndsWith(vbCrLf & vbCrLf)
            Dim B = Fluxo.ReadByte()
            If B < 0 Then Throw New EndOfStreamException()
            Texto.Append(ChrW(B))
        End While
        Return Texto.ToString()
    End Function

    Private Shared Sub Escrever(Fluxo As Stream, Texto As String)
        Dim Bytes = Text.Encoding.ASCII.GetBytes(Texto)
        Fluxo.Write(Bytes, 0, Bytes.Length)
    End Sub

    Private Shared Function Certificado(Host As String) As Security.Cryptography.X509Certificates.X509Certificate2
        Dim Par = Chaves()
        Return Pfx(Gerar(New Org.BouncyCastle.Asn1.X509.X509Name("CN=" & Host), Par.Public, Host), Par.Private)
    End Function

    ''' <summary>The certificate with its key, as a PKCS#12 package opened with the password "teste".</summary>
    Public Shared Function Pfx(Emitido As Org.BouncyCastle.X509.X509Certificate, Chave As Org.BouncyCastle.Crypto.AsymmetricKeyParameter) As Security.Cryptography.X509Certificates.X509Certificate2
        Return New Security.Cryptography.X509Certificates.X509Certificate2(PfxBytes(Emitido, Chave), "teste", Security.Cryptography.X509Certificates.X509KeyStorageFlags.Exportable)
    End Function

    Public Shared Function PfxBytes(Emitido As Org.BouncyCastle.X509.X509Certificate, Chave As Org.BouncyCastle.Crypto.AsymmetricKeyParameter) As Byte()
        Dim Pacote = New Org.BouncyCastle.Pkcs.Pkcs12StoreBuilder().Build()
        Pacote.SetKeyEntry("chave", New Org.BouncyCastle.Pkcs.AsymmetricKeyEntry(Chave), {New Org.BouncyCastle.Pkcs.X509CertificateEntry(Emitido)})
        Using Bytes As New MemoryStream
            Pacote.Save(Bytes, "teste".ToCharArray(), Aleatorio)
            Return Bytes.ToArray()
        End Using
    End Function

    Public Shared Function Chaves() As Org.BouncyCastle.Crypto.AsymmetricCipherKeyPair
        Dim Gerador As New Org.BouncyCastle.Crypto.Generators.RsaKeyPairGenerator
        Gerador.Init(New Org.BouncyCastle.Crypto.KeyGenerationParameters(Aleatorio, 2048))
        Return Gerador.GenerateKeyPair()
    End Function

    ''' <summary>A certificate issued by the test authority (a server's when a host is given).</summary>
    Public Shared Function Gerar(Nome As Org.BouncyCastle.Asn1.X509.X509Name, Chave As Org.BouncyCastle.Crypto.AsymmetricKeyParameter, Host As String) As Org.BouncyCastle.X509.X509Certificate
        Dim Gerador As New Org.BouncyCastle.X509.X509V3CertificateGenerator
        Gerador.SetSerialNumber(Org.BouncyCastle.Math.BigInteger.ProbablePrime(120, Aleatorio))
        Gerador.SetIssuerDN(NomeAutoridade)
        Gerador.SetSubjectDN(Nome)
        Gerador.SetNotBefore(DateTime.UtcNow.AddDays(-1))
        Gerador.SetNotAfter(DateTime.UtcNow.AddDays(2))
        Gerador.SetPublicKey(Chave)
        Gerador.AddExtension(Org.BouncyCastle.Asn1.X509.X509Extensions.BasicConstraints, True, New Org.BouncyCastle.Asn1.X509.BasicConstraints(Host Is Nothing))
        If Host IsNot Nothing Then Gerador.AddExtension(Org.BouncyCastle.Asn1.X509.X509Extensions.SubjectAlternativeName, False, New Org.BouncyCastle.Asn1.X509.GeneralNames(New Org.BouncyCastle.Asn1.X509.GeneralName(Org.BouncyCastle.Asn1.X509.GeneralName.DnsName, Host)))
        Return Gerador.Generate(New Org.BouncyCastle.Crypto.Operators.Asn1SignatureFactory("SHA256WITHRSA", ChavesAutoridade.Private, Aleatorio))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Escuta.Stop()
        Net.WebRequest.DefaultWebProxy = ProxyAnterior
    End Sub

End Class
