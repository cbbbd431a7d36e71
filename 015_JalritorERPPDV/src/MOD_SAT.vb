''' <summary>
''' Sends a sale to the SAT fiscal device and copies the authorised XML back onto the NFe. When the
''' first attempt fails with ErroAssinaturaAC, it renews the developer signature and tries once
''' more. Results are recorded either through modPDV.WS or directly in TAB_PreVenda, and
''' cancellation reuses that same AtualizarNoServidor path with situation "C". Every SAT call takes
''' its settings from PegarConfiguracaoSat. Failures surface as text containing "Erro", which is
''' tested with InStr, or as message boxes.
''' </summary>
Public Class MOD_SAT

    ''' <summary>
    ''' Returns False and leaves nfe untouched when the model is not "59". On success the server
    ''' record is written before nfe is filled, so an exception from AtualizarDadosCFe leaves nfe
    ''' without the serial, XML and QR signature.
    ''' </summary>
    Public Function AutorizarCFe(ByRef nfe As NF_e.Entidade.NFe) As Boolean
        Dim ret = New SAT.Entidades.RetornoVenda()

        If nfe.Ide_ModeloDocumento = "59" Then
            ret = EnviarVendaSat(nfe, ret)

            If ret.autorizado Then

                AtualizarDadosCFe(ret, CInt(nfe.Id))

                Dim cFe As New SAT.Schemas.CFeRecepcao.CFe
                ' The device serial is read from the authorised XML itself, so that XML must
                ' deserialize into CFeRecepcao.CFe.
                cFe = NF_e.UtilNFe.Serializacao.XMLParaClasse(Of SAT.Schemas.CFeRecepcao.CFe)(ret.xmlAutorizado)

                nfe.Ide_SerieSat = cFe.infCFe.ide.nserieSAT
                nfe.XmlEnvio = ret.xmlAutorizado
                nfe.Ide_AssinaturaQRCODE = ret.assinaturaQrCode


            Else
                nfe.ErroRetornoPDV = "Erro: " + ret.mensagem
            End If

        End If

        Return ret.autorizado
    End Function

    ''' <summary>
    ''' Returns True whenever the SAT reports the sale cancelled. The server update afterwards
    ''' swallows its own errors, so a failed server write still yields True.
    ''' </summary>
    Public Function CancelarCfe(cod As Integer, motivo As String) As Boolean
        Dim modPDV As New MOD_PDV
        Dim nfe As New NF_e.Entidade.NFe

#Region "Preenchimento da NFe para cancelar"

        ' On a Servidor network the NFe is rebuilt from XML returned by modPDV.WS.ReemprimirNFCe.
        ' Otherwise MOD_NFCe31.GerarCFe generates it locally, and its result is checked only for
        ' the text "Erro".
        If modPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            nfe = NF_e.UtilNFe.Serializacao.XMLParaClasse(Of NF_e.Entidade.NFe)(modPDV.WS.ReemprimirNFCe(cod))

        Else
            Dim modNFCe31 As New MOD_NFCe31
            Dim nfeParaGerar As New NF_e.Entidade.NFe

            Dim res = modNFCe31.GerarCFe(nfe, cod, False)
            If InStr(res, "Erro") Then
                MsgBox(res, MsgBoxStyle.Critical, "Atenção!")
                ' Exit Function returns the Boolean default, False, before any SAT call.
                Exit Function
            End If

        End If

#End Region

        ' The SAT is addressed by the access key with a "CFe" prefix, so key "123" becomes
        ' "CFe123". AtualizarNoServidor strips that prefix again when it stores NFeId.
        Dim chave = "CFe" & nfe.Ide_ChaveAcessoNFe

        'usar o retorno do cancelar para fazer a impressao. Ele retorna o XML de Cancelamento com todos os dados necessarios.
        Dim retCancel = New SAT.CancelarVenda().Cancelar(chave, PegarConfiguracaoSat())

        If retCancel.cancelado Then
            nfe.modeloImpressora_NFCE = modPDV.Configuracao.ModeloImpressora
            nfe.CaminhoLogoEmpresa = modPDV.Configuracao.Logomarca

            ' Declared As Object, so ImprimirCancelamentoCfe is resolved by late binding at run
            ' time.
            Dim objImpressao As Object = New SAT.ImpressaoCfe.Impressao()
            objImpressao.ImprimirCancelamentoCfe(nfe, retCancel)

            ' Runs after printing, so a server failure does not stop the cancellation receipt.
            AtualizarDadosCancelamentoCFeNoServidor(retCancel, cod, motivo)
        Else
            MessageBox.Show("Não foi possivel realizar o cancelamento. O SAT retornou: " & retCancel.MensagemCodigoRetorno, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Return retCancel.cancelado
    End Function

    ''' <summary>
    ''' Situation "N" makes AtualizarNoServidor skip CancelarNFCe and write the send protocol. With
    ''' no Try here, server exceptions propagate to AutorizarCFe.
    ''' </summary>
    Private Shared Sub AtualizarDadosCFe(dadosRetorno As SAT.Entidades.RetornoVenda, codNota As Integer)
        Dim dadosCFe As New WS_AlvoLin.DadosAtualizarCfe
        dadosCFe.Chave = dadosRetorno.ChaveConsulta
        dadosCFe.CodNota = codNota
        dadosCFe.XmlCfe = dadosRetorno.XmlAutorizado
        dadosCFe.AssinaturaQrCode = dadosRetorno.AssinaturaQrCode
        dadosCFe.NumeroSessao = dadosRetorno.NumeroSessao
        dadosCFe.Situacao = "N"

        'Grava no Servidor
        AtualizarNoServidor(dadosCFe, String.Empty)
    End Sub

    ''' <summary>
    ''' Situation "C" and the session number are set only for a cancelled return. Any exception,
    ''' including an "Erro" result thrown by AtualizarNoServidor, is shown and swallowed.
    ''' </summary>
    Private Shared Sub AtualizarDadosCancelamentoCFeNoServidor(dadosRetorno As SAT.Entidades.RetornoCancelamento, codNota As Integer, motivo As String)
        Try
            Dim dadosCFe As New WS_AlvoLin.DadosAtualizarCfe
            dadosCFe.Chave = dadosRetorno.ChaveConsulta
            dadosCFe.CodNota = codNota
            dadosCFe.XmlCancelamento = dadosRetorno.XmlAutorizado
            dadosCFe.AssinaturaQrCode = dadosRetorno.AssinaturaQRCode

            If dadosRetorno.cancelado Then
                dadosCFe.Situacao = "C"
                dadosCFe.NumeroSessao = dadosRetorno.NumeroSessao

            End If

            'Grava no Servidor
            AtualizarNoServidor(dadosCFe, motivo)

        Catch ex As Exception
            MessageBox.Show("Erro: " & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A cancelled record first goes through modPDV.CancelarNFCe with the reason, and an "Erro"
    ''' result aborts before the CFe data is written. The data then goes either to
    ''' modPDV.WS.AtualizarDadosCFe or into the TAB_PreVenda row whose Cod equals CodNota.
    ''' </summary>
    Private Shared Sub AtualizarNoServidor(dadoscfe As WS_AlvoLin.DadosAtualizarCfe, motivoCancelamento As String)
        Dim modPDV As Object = New MOD_PDV

        If dadoscfe.Situacao = "C" Then 'Cancelado
            Dim res As String = modPDV.CancelarNFCe(dadoscfe.CodNota, motivoCancelamento, True)
            ' InStr returns a 1-based position, so "Erro: x" gives 1, which converts to True; zero
            ' means the text was not found.
            If InStr(res, "Erro") Then
                Throw New Exception(res)
            End If
        End If

        If modPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            Dim resAtualizar = modPDV.WS.AtualizarDadosCFe(dadoscfe)
        Else
            ' The two lists are parallel, so each field name must be added together with its value
            ' at the same index.
            Dim lstCampos As New ArrayList
            Dim lstValores As New ArrayList
            ' Sale columns are written only when XmlCfe is present. A cancellation carries only
            ' XmlCancelamento, so it leaves those columns as they are.
            If dadoscfe.XmlCfe IsNot Nothing Then
                Dim cFe As New SAT.Schemas.CFeRecepcao.CFe
                cFe = NF_e.UtilNFe.Serializacao.XMLParaClasse(Of SAT.Schemas.CFeRecepcao.CFe)(dadoscfe.XmlCfe)
                lstCampos.Add("CFeNumero") : lstValores.Add(Evvavex.Util.ConversorHelper.Int(cFe.infCFe.ide.nCFe))
                lstCampos.Add("SerieEquipamentoSat") : lstValores.Add(cFe.infCFe.ide.nserieSAT)
                lstCampos.Add("CfeAssinaturaQrCode") : lstValores.Add(dadoscfe.AssinaturaQrCode)
                lstCampos.Add("CfeXml") : lstValores.Add(dadoscfe.XmlCfe)

            End If
            ' NumeroSessao goes to the cancellation or the send protocol column, depending on
            ' Situacao.
            If dadoscfe.Situacao = "C" Then 'Cancelado
                lstCampos.Add("NFeProtocoloCancelamento") : lstValores.Add(dadoscfe.NumeroSessao)
                lstCampos.Add("CFeXmlCancelamento") : lstValores.Add(dadoscfe.XmlCancelamento)
            Else
                lstCampos.Add("NFeProtocoloEnvio") : lstValores.Add(dadoscfe.NumeroSessao)
                lstCampos.Add("NFeId") : lstValores.Add(dadoscfe.Chave.Replace("CFe", ""))
            End If

            ' Status 2 marks a cancelled row and 0 an authorised one.
            lstCampos.Add("Status") : lstValores.Add(If(dadoscfe.Situacao = "C", 2, 0))

            Dim db As New MOD_DB
            Dim ret As Object = db.GravaDados("TAB_PreVenda", True, dadoscfe.CodNota, "", False, lstCampos, lstValores, "Cod", False, False, "", Nothing)

            If InStr(ret, "Erro") > 0 Then
                Throw New Exception(ret)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Makes at most two attempts with the same EnviarVenda instance. The second runs only after an
    ''' ErroAssinaturaAC failure, and only if VerificaErro finds no error in the result of
    ''' GerarAssociarAssinaturaAC. A final failure is shown before the return object is handed back.
    ''' </summary>
    Public Function EnviarVendaSat(nfe As NF_e.Entidade.NFe, retornoSat As SAT.Entidades.RetornoVenda) As SAT.Entidades.RetornoVenda
        Dim ev As New SAT.EnviarVenda()
        Dim modPDV As New MOD_PDV
        retornoSat = EnviarVendaSat(nfe, retornoSat, ev)

        If retornoSat.Autorizado Then
            'Continua o processo
            Return retornoSat
        ElseIf retornoSat.ErroAssinaturaAC Then
            'Renova assinatura do desenvolvedor e tenta novamente.
            Dim modPdv2 = New MOD_PDV

            Dim result = modPdv2.GerarAssociarAssinaturaAC()

            If String.IsNullOrWhiteSpace(modPDV.VerificaErro(result)) Then
                retornoSat = EnviarVendaSat(nfe, retornoSat, ev)
            End If
        End If

        If retornoSat.Autorizado = False Then
            MsgBox("Falha ao enviar CFe para o SAT." & retornoSat.Mensagem, MsgBoxStyle.Critical, "Atenção!")
        End If

        Return retornoSat

    End Function

    ''' <summary>
    ''' Exceptions from Enviar are shown and swallowed, and the incoming retornoSat is then returned
    ''' unchanged. The caller therefore judges the attempt by the flags that object already held.
    ''' </summary>
    Private Function EnviarVendaSat(nfe As NF_e.Entidade.NFe, retornoSat As SAT.Entidades.RetornoVenda, enviarVenda As SAT.EnviarVenda) As SAT.Entidades.RetornoVenda

        Try
            retornoSat = enviarVenda.Enviar(nfe, PegarConfiguracaoSat())
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Atenção!")
        End Try

        Return retornoSat
    End Function


    ''' <summary>
    ''' Always returns text: either the consultation message or "Falha ao testar o SAT." followed by
    ''' the exception message.
    ''' </summary>
    Public Function TestarSat() As String
        Dim retornoConsultaSat As New SAT.Entidades.RetornoConsultaSat()
        Try

            Dim objTesteSat As Object = New SAT.TestarSat(PegarConfiguracaoSat().ModeloSat)
            objTesteSat.Testar()
            retornoConsultaSat = objTesteSat.retornoConsultaSAT
            Return retornoConsultaSat.Mensagem
        Catch ex As Exception
            Return "Falha ao testar o SAT. " & ex.Message
        End Try


    End Function

    ''' <summary>
    ''' Built fresh on every call from a new MOD_PDV's Configuracao, and nothing is cached here.
    ''' </summary>
    Public Function PegarConfiguracaoSat() As SAT.Entidades.ConfiguracaoSat
        Dim configuracaoSat As New SAT.Entidades.ConfiguracaoSat

        Dim modPDV As New MOD_PDV

        configuracaoSat.AssinaturaAC = modPDV.Configuracao.AssinaturaAc
        configuracaoSat.CodigoAtivacao = modPDV.Configuracao.CodigoAtivacaoSat
        configuracaoSat.ModeloSat = Evvavex.Util.EnumHelper.RetornaEnum(Of Jalritor.SAT.ModeloSat)(modPDV.Configuracao.ModeloSat)
        ' Pads the terminal code to at least three digits: 7 becomes "007", while 1234 stays
        ' "1234" because PadLeft never truncates.
        configuracaoSat.NumeroCaixa = modPDV.Configuracao.CodTerminal.ToString.PadLeft(3, "0")
        configuracaoSat.VersaoLeiaute = modPDV.Configuracao.VersaoLeiauteSat
        ' Takes the CNPJ of the configured company from TAB_Empresas by Cod. GerarAssinaturaAC and
        ' AssociarAssinaturaAC replace it when given another company code.
        configuracaoSat.CnpjCliente = modPDV.RetornaBranco(modPDV.PegaCampo("TAB_Empresas", "CNPJ", modPDV.Configuracao.CodEmpresas, "", "Cod"))
        Return configuracaoSat

    End Function

    ''' <summary>
    ''' Returns the result of GerarAssinaturaAC once the connection check passes. That result is
    ''' saved into the configuration only when VerificaErro finds no error and it is not blank.
    ''' </summary>
    Public Function GerarAssinaturaAC(Optional codEmpresas As Integer = 0) As String
        Dim modPDV As New MOD_PDV

        ' With SAT disabled this returns an empty string, where AssociarAssinaturaAC returns an
        ' error message.
        If Not modPDV.Configuracao.UsaSat Then
            Return String.Empty
        End If

        Dim conectado As Boolean
        Try
            ' Any exception from the connection check counts as not connected.
            conectado = modPDV.WS.VerificaConexao
        Catch
            conectado = False
        End Try

        If conectado = False Then
            Return "Erro: Não foi possível efetuar a conexão com o servidor"
        End If

        Dim retorno As String

        Try
            'Pega a configuração
            Dim configSat = PegarConfiguracaoSat()
            ' A codEmpresas of 0, or one equal to the configured company, keeps the CNPJ from
            ' PegarConfiguracaoSat.
            If codEmpresas > 0 AndAlso modPDV.Configuracao.CodEmpresas <> codEmpresas Then
                configSat.CnpjCliente = modPDV.RetornaBranco(modPDV.PegaCampo("TAB_Empresas", "CNPJ", codEmpresas, "", "Cod"))
            End If

            'Gera a assinatura AC
            retorno = modPDV.WS.GerarAssinaturaAC(configSat.CnpjCliente)

            ''Grava
            If String.IsNullOrWhiteSpace(modPDV.VerificaErro(retorno)) Then

                If Not String.IsNullOrWhiteSpace(retorno) Then
                    modPDV.Configuracao.AssinaturaAc = retorno
                    modPDV.SalvaConfiguracao(modPDV.Configuracao)
                End If
            End If

        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try

        Return retorno

    End Function

    ''' <summary>
    ''' An empty string means the device registered the signature, and every failure returns text
    ''' starting with "Erro: ". Blank arguments fall back to the configured signature and activation
    ''' code, so a caller can override just one of them.
    ''' </summary>
    Public Function AssociarAssinaturaAC(Optional assinaturaAC As String = "", Optional codigoAtivacao As String = "", Optional codEmpresas As Integer = 0) As String

        Try
            Dim modPDV = New MOD_PDV

            If Not modPDV.Configuracao.UsaSat Then
                Return "Erro: PDV não configurado para usar o SAT"
            End If

            Dim configSat = PegarConfiguracaoSat()

            If Not String.IsNullOrWhiteSpace(assinaturaAC) Then
                configSat.AssinaturaAC = assinaturaAC
            End If

            If Not String.IsNullOrWhiteSpace(codigoAtivacao) Then
                configSat.CodigoAtivacao = codigoAtivacao
            End If
            If codEmpresas > 0 Then
                If modPDV.Configuracao.CodEmpresas <> codEmpresas Then
                    configSat.CnpjCliente = modPDV.RetornaBranco(modPDV.PegaCampo("TAB_Empresas", "CNPJ", codEmpresas, "", "Cod"))
                End If
            End If

            Dim returnoAssociar = New SAT.AssinaturaAC().AssociarAssinaturaAc(configSat)

            If Not returnoAssociar.AssinaturaRegistrada Then
                Return "Erro: " & returnoAssociar.MensagemRetorno
            End If
        Catch ex As Exception
            Return "Erro: " & ex.Message
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Late-bound print call; the optional TEF lines are passed through as given, including
    ''' Nothing.
    ''' </summary>
    Public Sub ImprimirCfe(NFCe As NF_e.Entidade.NFe, Optional ListTextoTEF As List(Of String) = Nothing)
        Dim objImpressao As Object = New SAT.ImpressaoCfe.Impressao

        objImpressao.ImprimirCfe(NFCe, ListTextoTEF)
    End Sub

    Public Sub New()

    End Sub
End Class
