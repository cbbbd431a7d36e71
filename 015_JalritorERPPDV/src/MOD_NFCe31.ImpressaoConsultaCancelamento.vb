' Prints NFC-e receipts, cleans text for fiscal documents, and keeps TAB_PreVenda rows in step
' with what SEFAZ answers. CancelarNFe loads a pre-sale row, checks it, asks the status service,
' requests the cancellation, and then writes the cancellation protocol back to the row.
' ConsultaNFCe queries a note's situation and either records it as denied through
' CancelarPreVendaDenegada or stores its protocol data through AtualizaDadosPreVenda. Both
' web-service paths get their certificate from RetornaCertificadoDigital, which comes from the web
' service on a server network and from the company row otherwise.
Imports System.IO
Imports System.Text
Imports Jalritor.PAF
Imports Jalritor.SAT
Imports Jalritor.ERP.PDV.WS_AlvoLin
Imports Jalritor.NF_e.Entidade

Partial Public Class MOD_NFCe31

#Region "NF-e / NFC-e"

    ''' <summary>
    ''' Acts only on model "65" documents; any other model prints nothing. Every path returns
    ''' String.Empty, so the return value carries no result.
    ''' </summary>
    Public Function ImprimeNFCe(NFCe As NF_e.Entidade.NFe, Optional ListTextoTEF As List(Of String) = Nothing) As String

        Dim XMLNota As New NF_e.ImpressaoNFCe.Impressao

        'Gera DANF da NFCe
        If NFCe.Ide_ModeloDocumento = "65" Then

            ' Printer model, printer name and number of copies come from the PDV configuration and
            ' travel to the printer inside the NFe object.
            NFCe.modeloImpressora_NFCE = modiPDV.Configuracao.ModeloImpressora
            NFCe.NomeImpressora = modiPDV.RetornaBranco(modiPDV.Configuracao.ImpressoraNFCe)
            NFCe.NumeroViasNFCe = modiPDV.Configuracao.NumeroViasNFCe

            Dim pastaExecutavel = Application.StartupPath
            Dim extFormato = ".jpg"

            ' Only the two Bematech models use a .jpg logo; every other model uses .bmp.
            If (modiPDV.Configuracao.ModeloImpressora <> NF_e.ModeloImpressora_NFCE.Bematech20ILC) And (modiPDV.Configuracao.ModeloImpressora <> NF_e.ModeloImpressora_NFCE.Bematech4200TH) Then
                extFormato = ".bmp"
            End If

            ' The company-specific file is tried first, then the generic one. For example, company
            ' 3 on a Bematech4200TH tries logonfe_3.jpg, then logonfe.jpg, then falls back to
            ' logonfe.bmp; the .bmp fallback is not checked for existence.
            Dim arquivoLogo As String = "logonfe_" & NFCe.CodEmpresas & extFormato
            If Not File.Exists(pastaExecutavel & "\" & arquivoLogo) Then
                arquivoLogo = "logonfe" & extFormato
                If Not File.Exists(pastaExecutavel & "\" & arquivoLogo) And extFormato = ".jpg" Then arquivoLogo = "logonfe.bmp"
            End If

            NFCe.CaminhoLogoEmpresa = pastaExecutavel & "\" & arquivoLogo
            ' Passing the cancelled flag lets a note already in the Cancelado state be printed as
            ' cancelled.
            Dim bCancelada As Boolean = False
            If NFCe.Situacao = NF_e.Status.Cancelado Then bCancelada = True

            XMLNota.ImprimirNFCE(NFCe, bCancelada, True, "Consumidor", True, ListTextoTEF)
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Trims the input and swaps each character found in ComAcentoChar for the character at the
    ''' same position in SemAcentoChar. For example, "Ação" becomes "Acao", and º or ª become ".".
    ''' It then escapes the HTML-sensitive characters. Empty input, or input that trims to nothing,
    ''' returns "".
    ''' </summary>
    Function TirarAcento(ByVal Palavra As String) As String

        Dim NovaPalavra As String = ""
        Dim Indice As Integer
        Dim Letra_Texto, Letra_Comp As String

        Palavra = Trim(Palavra)

        ' Letras com acento
        Dim ComAcentoChar As String = "àáâãäèéêëìíîïòóôõöùúûüÀÁÂÃÄÈÉÊËÌÍÎÒÓÔÕÖÙÚÛÜçÇñÑº°ª¹²³"
        ' Letras sem acento
        Dim SemAcentoChar As String = "aaaaaeeeeiiiiooooouuuuAAAAAEEEEIIIOOOOOUUUUcCnN...123"

        If Palavra <> "" Then
            For Indice = 1 To Len(Palavra)
                Letra_Texto = Mid(Palavra, Indice, 1)
                ' InStr is 1-based and returns 0 when there is no match, so a match position can
                ' be used directly with Mid on the plain-letter table.
                Letra_Comp = InStr(ComAcentoChar, Letra_Texto)

                If (Letra_Comp > 0) Then
                    Letra_Texto = Mid(SemAcentoChar, Letra_Comp, 1)
                End If

                NovaPalavra = NovaPalavra & Letra_Texto

            Next Indice
            TirarAcento = NovaPalavra

            'Removendo todas as tags do html para nao aparecerem na nota
            TirarAcento = Replace(TirarAcento, "&nbsp;", " ")
            ' The ampersand itself is never escaped, so a second pass leaves entities already
            ' produced unchanged; for example "a<b" becomes "a&lt;b" on both passes.
            TirarAcento = Replace(TirarAcento, "<", "&lt;")
            TirarAcento = Replace(TirarAcento, ">", "&gt;")
            TirarAcento = Replace(TirarAcento, Chr(34), "&quot;")
            TirarAcento = Replace(TirarAcento, "'", "&#39;")

        Else

            TirarAcento = ""

        End If

    End Function

    ''' <summary>
    ''' Returns the text with control characters, quotes, angle brackets, ^, ` and ~ turned into
    ''' spaces. Accented characters are mapped to plain letters where possible. Unlike TirarAcento,
    ''' this does not trim, so the output keeps the input's length for single-character
    ''' replacements.
    ''' </summary>
    Function RetiraCaracteresEspeciais(Texto As String, Optional caracterASC As Integer = 0, Optional caracterASCTroca As String = "") As String

        Dim Texto2 As String = ""
        Dim Letra As String = TirarAcento(Texto)
        Dim LetraAscii As Integer = 0

        ' The loop reads the original Texto, so the character from TirarAcento above is
        ' overwritten on the first pass; a character whose Asc is 127 or more is de-accented,
        ' and becomes a space if it still has no plain equivalent.
        For i As Integer = 1 To Len(Texto)
            Letra = Mid$(Texto, i, 1)
            LetraAscii = Asc(Letra)

            ' Codes below 32 become spaces, except line feed (10) and carriage return (13), so
            ' line breaks survive.
            If LetraAscii < 32 And LetraAscii <> 10 And LetraAscii <> 13 Then
                Letra = " "
            Else
                ' The optional swap replaces the character whose code is caracterASC. The checks
                ' below still test the original code, so the swap only holds for codes not listed
                ' there.
                If caracterASC > 0 Then
                    If LetraAscii = caracterASC Then Letra = caracterASCTroca
                End If
                If LetraAscii = 34 Then 'Aspas duplas
                    Letra = " "
                ElseIf LetraAscii = 39 Then 'Aspas simples
                    Letra = " "
                ElseIf LetraAscii = 60 Then 'Menor
                    Letra = " "
                ElseIf LetraAscii = 62 Then 'Maior
                    Letra = " "
                ElseIf LetraAscii = 94 Then 'Circunflexo
                    Letra = " "
                ElseIf LetraAscii = 96 Then 'Crase
                    Letra = " "
                ElseIf LetraAscii = 126 Then 'Til
                    Letra = " "
                ElseIf LetraAscii >= 127 Then 'DEL
                    ' For example, "é" has a code of 127 or more and maps to "e". A symbol outside
                    ' the accent table keeps its high code and so becomes a space.
                    Letra = TirarAcento(Letra)
                    If Asc(Letra) >= 127 Then Letra = " "
                End If

            End If

            Texto2 &= Letra
        Next

        Return Texto2

    End Function

    ''' <summary>
    ''' Builds parallel field and value lists, matched by index, and writes them to the TAB_PreVenda
    ''' row whose Cod equals CodPreVenda.
    ''' </summary>
    Private Sub AtualizaDadosPreVenda(Contingencia As Integer, ID As String, Lote As String, Protocolo As String, CodPreVenda As Integer, TipoAmbiente As Integer, DataHoraFaturamento As Date, DataRecebimento As String, Optional NFeProtocoloCancelamento As String = "", Optional XMLDistribuicao As String = "")

        Dim Campos As New ArrayList
        Dim Valores As New ArrayList

        Campos.Add("NFeContingencia")
        Valores.Add(Contingencia)

        Campos.Add("NFeID")
        Valores.Add(ID)

        Campos.Add("NFeLote")
        Valores.Add(Lote)

        ' For a String, "= Nothing" is also true for "", so both end up stored as an empty
        ' protocol.
        If Protocolo = Nothing Then Protocolo = ""
        Campos.Add("NFeProtocoloEnvio")
        Valores.Add(Protocolo)

        Campos.Add("NFeTipoAmbiente")
        Valores.Add(TipoAmbiente)

        Campos.Add("DataHoraFaturamento")
        Valores.Add(DataHoraFaturamento)

        ' The reception date, cancellation protocol and distribution XML are written only when
        ' non-empty. Empty values are left out of the write entirely.
        If DataRecebimento <> "" Then
            Campos.Add("NFeDataRecebimento")
            Valores.Add(DataRecebimento)
        End If

        If NFeProtocoloCancelamento <> "" Then
            Campos.Add("NFeProtocoloCancelamento")
            Valores.Add(NFeProtocoloCancelamento)
        End If

        If XMLDistribuicao <> "" Then
            Campos.Add("NFeXMLDistribuicao")
            Valores.Add(XMLDistribuicao)
        End If

        modiDB.GravaDados("TAB_PreVenda", True, CodPreVenda, "", False, Campos, Valores, "Cod", False, False, "", Nothing)

    End Sub

    ''' <summary>
    ''' Writes denial data into the pre-sale row, with the SEFAZ reason prefixed by "Nota Fiscal
    ''' Denegada: ", then registers the cancellation through the PDV module.
    ''' </summary>
    Private Function CancelarPreVendaDenegada(NFCe As NF_e.Entidade.NFe, CodPreVenda As Integer)

        Dim MotivoDenegada As String = "Nota Fiscal Denegada: " & NFCe.Motivo

        'Cancela Pelo PDV
        Dim CampoPreVenda As New ArrayList
        Dim ValorPreVenda As New ArrayList

        ' Writes Status 2, sets Denegada and Emitido to 1, and stores the access key and
        ' environment so the row still identifies the note.
        CampoPreVenda.Add("Status")
        ValorPreVenda.Add(2)

        CampoPreVenda.Add("Motivo")
        ValorPreVenda.Add(MotivoDenegada)

        CampoPreVenda.Add("NFeID")
        ValorPreVenda.Add(NFCe.Ide_ChaveAcessoNFe)

        CampoPreVenda.Add("NFeTipoAmbiente")
        ValorPreVenda.Add(NFCe.Ide_Ambiente)

        If NFCe.ProtocoloCancelameto <> "" Then
            CampoPreVenda.Add("NFeProtocoloCancelamento")
            ValorPreVenda.Add(NFCe.ProtocoloCancelameto)
        End If

        CampoPreVenda.Add("Denegada")
        ValorPreVenda.Add(1)

        CampoPreVenda.Add("Emitido")
        ValorPreVenda.Add(1)

        ' The result goes into Mensagem, which is not local to this method, and is returned to the
        ' caller.
        Mensagem = modiDB.GravaDados("TAB_PreVenda", True, CodPreVenda, "", False, CampoPreVenda, ValorPreVenda, "Cod", False, False, "", Nothing)

        ' The PDV cancellation runs only when the write's message contains no "Erro". Otherwise
        ' the write's error message is returned unchanged.
        If InStr(Mensagem, "Erro") = 0 Then Mensagem = modiPDV.GravarCancelamentoNota(CodPreVenda, MotivoDenegada)

        Return Mensagem

    End Function

    ''' <summary>
    ''' The row is changed only when the query reports an authorised note that has a protocol; any
    ''' other result leaves it untouched.
    ''' </summary>
    Public Sub ConsultaNFCe(nfce As NFe, CodPreVenda As Integer)

        Dim consultaNotaFiscal As New NF_e.ConsultaNFe
        ' ConsultaSituacaoNFE fills Situacao, cStat, Protocolo and the other fields read below on
        ' the same nfce object.
        consultaNotaFiscal.ConsultaSituacaoNFE(nfce, RetornaCertificadoDigital(nfce.CodEmpresas), True)

        If nfce.Situacao = NF_e.Status.Emissao_Finalizada_Autorizado And nfce.Protocolo <> Nothing Then

            ' These cStat values send the note down the denial path. Any other authorised result
            ' updates protocol, lot, dates and distribution XML, with the row key taken from
            ' nfce.Id and the contingency flag set to 1.
            If nfce.cStat.Equals("110") Or nfce.cStat.Equals("205") Or nfce.cStat.Equals("301") Or nfce.cStat.Equals("302") Or nfce.cStat.Equals("303") Then

                'Cancela Pelo PDV
                CancelarPreVendaDenegada(nfce, CodPreVenda)

            Else

                'Atualiza Protocolo, lote e etc
                AtualizaDadosPreVenda(1, nfce.Ide_ChaveAcessoNFe, nfce.nrLote, nfce.Protocolo, CInt(nfce.Id), nfce.Ide_Ambiente, nfce.Ide_DataHoraEmissao, nfce.DataHoraAutorizacao, "", nfce.XmlDistribuicao)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string on success unless the cancellation e-mail runs, in which case its
    ''' result is returned. Failures return text starting with "Erro:".
    ''' </summary>
    Public Function CancelarNFe(codPreVenda As Integer, motivo As String) As String

        Dim msg As String = String.Empty

        If String.IsNullOrWhiteSpace(motivo) Then
            Return "Erro: Informe o Motivo do Cancelamento!"
        Else
            ' Length is measured after trimming. For example, "Erro digitacao" has 14 characters
            ' and is rejected.
            If Len(Trim(motivo)) < 15 OrElse Len(Trim(motivo)) > 255 Then Return "Erro: Motivo precisa ter entre 15 e 255 caracteres!"
        End If

        Dim sql As New StringBuilder

        ' Every selected column except the key join is wrapped in isnull, so the direct reads
        ' below never meet DBNull. Fuso horário defaults to -03:00 and the environment to 2.
        sql.AppendLine(" SELECT isnull(pre.NFeID, '') as NFeID,  ")
        sql.AppendLine("        isnull(pre.NFeProtocoloEnvio, '') as NFeProtocoloEnvio, ")
        sql.AppendLine("        isnull(pre.NFeContingencia, 0) as NFeContingencia, ")
        sql.AppendLine("        isnull(pre.CodEmpresas, 0) as CodEmpresas, ")
        sql.AppendLine("        isnull(pre.Modelo, '') as Modelo, ")
        sql.AppendLine("        isnull(pre.EmailEnviado, 0) as EmailEnviado, ")
        sql.AppendLine("        isnull(emp.CNPJ, '') as CNPJEmpresa, ")
        sql.AppendLine("        isnull(emp.FusoHorario, '-03:00') as FusoHorario, ")
        sql.AppendLine("        isnull(emp.TipoAmbienteNFE, 2) as TipoAmbienteNFE, ")
        sql.AppendLine("        isnull(cidEmp.Estado, '') as Estado, ")
        sql.AppendLine("        isnull(cidEmp.CodEstadoIBGE, 0) as CodEstadoIBGE ")
        sql.AppendLine(" FROM TAB_PreVenda pre ")
        sql.AppendLine(" INNER JOIN TAB_Empresas emp ON emp.Cod = pre.CodEmpresas ")
        sql.AppendLine(" INNER JOIN TAB_Cidades cidEmp ON cidEmp.Cod = emp.CodCidades ")
        sql.AppendLine(" WHERE pre.Cod = " & codPreVenda)

        Dim dt As DataTable = modiDB.GeraTabela(sql.ToString, "tab")

        ' A missing pre-sale row, or one whose company or city join fails, yields no row.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Return "Erro: Nota Fiscal não encontrada!"
        Else
            Dim ID As String = dt.Rows(0)("NFeID")
            Dim Protocolo As String = dt.Rows(0)("NFeProtocoloEnvio")

            ' Cancellation needs both the access key and the authorisation protocol already stored
            ' on the row.
            If String.IsNullOrWhiteSpace(ID) OrElse String.IsNullOrWhiteSpace(Protocolo) Then
                Return "Erro: É necessário o ID e Protocolo da NFe para o cancelamento."
            Else
                'Se estiver em modo de Contingência, não permitir o cancelamento por aqui
                If dt.Rows(0)("NFeContingencia") = 2 Then
                    Return "Erro: Não é possível Cancelar/Excluir uma Nota Fiscal com status de CONTINGÊNCIA. A mesma deve ser enviada para o Sefaz."
                Else
                    Dim nfce As New NFe

                    '----- CANCELAMENTO DA NOTA -----
                    motivo = TirarAcento(motivo)

                    ' This first NFe object carries only what the status service needs:
                    ' environment, company, state and normal emission type.
                    nfce.Ide_Ambiente = dt.Rows(0)("TipoAmbienteNFE")
                    nfce.CodEmpresas = dt.Rows(0)("CodEmpresas")
                    nfce.Ide_CodUFEmitente = dt.Rows(0)("CodEstadoIBGE")
                    nfce.Emit_SiglaUF = dt.Rows(0)("Estado").ToString.ToUpper
                    nfce.Ide_TipoEmissao = NF_e.Tipo_Emissao_NFE.Normal

                    'Verifica Status de Serviço antes para pegar data/hora certos
                    Dim statusServico As New NF_e.ConsultaStatusServico
                    Dim lTimeOut As Integer
                    Dim sMotivo As String = String.Empty
                    statusServico.Consultar(nfce, RetornaCertificadoDigital(nfce.CodEmpresas),
                                            lTimeOut, sMotivo)

                    ' A new NFe object carries the cancellation request, filled from the query row
                    ' with key, protocol, model, CNPJ, state and time zone.
                    nfce = New NFe
                    nfce.Ide_ChaveAcessoNFe = ID
                    nfce.Protocolo = Protocolo
                    nfce.Ide_Ambiente = dt.Rows(0)("TipoAmbienteNFE")
                    nfce.Ide_ModeloDocumento = dt.Rows(0)("Modelo")
                    nfce.Emit_CNPJ = dt.Rows(0)("CNPJEmpresa")
                    nfce.Ide_CodUFEmitente = dt.Rows(0)("CodEstadoIBGE")
                    nfce.FusoHorario = dt.Rows(0)("FusoHorario")
                    nfce.CodEmpresas = dt.Rows(0)("CodEmpresas")
                    nfce.Ide_TipoEmissao = NF_e.Tipo_Emissao_NFE.Normal
                    nfce.FusoHorarioHorasVariacao = 0
                    nfce.XmlSalvarAquivo = False

                    Dim webServ As New NF_e.CancelamentoNFE
                    ' SolicitarCancelamento reports its outcome on the same nfce object, through
                    ' Situacao, ProtocoloCancelameto, XmlDistribuicao and Motivo.
                    webServ.SolicitarCancelamento(nfce, motivo, RetornaCertificadoDigital(nfce.CodEmpresas))
                    ' Success is taken as Situacao 2 together with a cancellation protocol.
                    ' Anything else returns the SEFAZ reason with an "Erro: " prefix.
                    If nfce.Situacao = 2 And nfce.ProtocoloCancelameto <> Nothing Then
                        'Atualiza Protocolo de Cancelamento
                        Dim CamposCancelamento As New ArrayList
                        Dim ValoresCancelamento As New ArrayList

                        CamposCancelamento.Add("NFeProtocoloCancelamento")
                        ValoresCancelamento.Add(nfce.ProtocoloCancelameto)

                        CamposCancelamento.Add("NFeXmlCancelamento")
                        ValoresCancelamento.Add(nfce.XmlDistribuicao)


                        ' The cancellation protocol and the XML returned by the cancellation are
                        ' stored on the same pre-sale row.
                        Dim retornoGrava As String = modiDB.GravaDados("TAB_PreVenda", True, codPreVenda, "", False, CamposCancelamento, ValoresCancelamento, "Cod", False, False, "", Nothing)
                        ' A write error stops the method before any e-mail is sent and returns the
                        ' write's own message.
                        If modiPDV.VerificaErro(retornoGrava) <> "" Then Return retornoGrava

                        ' The cancellation e-mail goes out only when the sale's e-mail was already
                        ' sent, flagged by EmailEnviado = 1.
                        If dt.Rows(0)("EmailEnviado") = 1 Then msg = EnviarEmailCancelamentoNota(codPreVenda)

                    Else
                        msg = "Erro: " & nfce.Motivo
                    End If

                End If

            End If

        End If

        Return msg

    End Function

    ''' <summary>
    ''' Returns Nothing rather than throwing when no certificate can be produced. Callers pass the
    ''' result straight to the web-service classes.
    ''' </summary>
    Public Function RetornaCertificadoDigital(codEmpresas As Integer) As System.Security.Cryptography.X509Certificates.X509Certificate2

        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then

            ' On a server network the certificate comes from the web service, and its Object
            ' result is converted to X509Certificate2.
            Dim obj As Object = WS.RetornaCertificadoDigital(codEmpresas)
            Dim cert As System.Security.Cryptography.X509Certificates.X509Certificate2
            cert = obj
            Return cert

        Else
            'se chegar aqui é porque o ponto de venda não tem conexao com o servidor via webService, então tentaremos buscar o certificado de outra forma

            'verificaremos se tem senha nas Empresas
            Dim SQL As String = " Select isnull(SenhaCertificadoDigital, '') as SenhaCertificadoDigital, "
            ' The bytes column is not wrapped in isnull, so it can be DBNull and is tested before
            ' use.
            SQL &= " CertificadoDigitalBytes "
            SQL &= " From TAB_Empresas "
            SQL &= " Where Cod = " & codEmpresas
            Dim dt As DataTable = modiDB.GeraTabela(SQL, "tab")
            ' An unknown company code yields no row and therefore no certificate.
            If dt.Rows.Count = 0 Then Return Nothing

            ' An empty password means no certificate is built from the stored bytes.
            Dim senha As String = dt.Rows(0)("SenhaCertificadoDigital")
            If senha <> "" Then

                'Certificar se o pacote de certificado tem senha
                Dim pacoteCertificado As Object
                Dim Imagem As Byte()
                ' When the column is DBNull, Imagem stays Nothing, and building the certificate
                ' fails into the Catch below.
                If Not IsDBNull(dt.Rows(0)("CertificadoDigitalBytes")) Then Imagem = dt.Rows(0)("CertificadoDigitalBytes")


                Try
                    ' MachineKeySet keeps the private key in the machine key store rather than the
                    ' user profile.
                    pacoteCertificado = New System.Security.Cryptography.X509Certificates.X509Certificate2(Imagem, senha, System.Security.Cryptography.X509Certificates.X509KeyStorageFlags.MachineKeySet)
                    Dim cert As System.Security.Cryptography.X509Certificates.X509Certificate2
                    cert = pacoteCertificado
                    Return cert
                Catch ex As Exception
                    ' A wrong password, corrupt bytes or missing bytes all end here as Nothing.
                    Return Nothing
                End Try

            Else

                Return Nothing

            End If


        End If


    End Function

#End Region

End Class
