Public Class CancelamentoNFCeTests

    Private Const Chave As String = "41260311222333000181650010000000071000000070"

    Private Shared Function Sefaz(Pedido As String) As String
        ' The match is a plain substring test on the request, so a request carrying event type
        ' 110111 gets the event reply and any other request gets the status reply.
        If Pedido.Contains("<tpEvento>110111</tpEvento>") Then
            ' The event reply echoes Chave and carries protocol 141260000000099, the value the
            ' test later expects in NFeProtocoloCancelamento.
            Return ServicoSefazLocal.Envelope("<nfeResultMsg xmlns=""http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4""><retEnvEvento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""><idLote>0</idLote><tpAmb>2</tpAmb><cStat>128</cStat>" &
                                             "<retEvento versao=""1.00""><infEvento><tpAmb>2</tpAmb><cOrgao>41</cOrgao><cStat>135</cStat><xMotivo>Evento registrado e vinculado a NF-e</xMotivo><chNFe>" & Chave &
                                             "</chNFe><tpEvento>110111</tpEvento><nSeqEvento>1</nSeqEvento><nProt>141260000000099</nProt></infEvento></retEvento></retEnvEvento></nfeResultMsg>")
        End If
        Return ServicoSefazLocal.Envelope("<nfeResultMsg xmlns=""http://www.portalfiscal.inf.br/nfe/wsdl/NFeStatusServico4""><retConsStatServ versao=""4.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""><tpAmb>2</tpAmb><verAplic>PR</verAplic>" &
                                         "<cStat>107</cStat><xMotivo>Servico em Operacao</xMotivo><cUF>41</cUF><dhRecbto>2026-03-15T10:00:00-03:00</dhRecbto></retConsStatServ></nfeResultMsg>")
    End Function

    ''' <summary>
    ''' A sold NFC-e cancelled from the terminal (local mode) as the sales screen asks for it: the
    ''' company's certificate from the database signs the event, the state's service registers it,
    ''' and the sale keeps the cancellation protocol and event file and is recorded as cancelled.
    ''' </summary>
    <Fact>
    Public Sub NFCeCanceladaNoTerminal()
        ' The database and the local service live for the whole test and are disposed together at
        ' its end.
        Using Banco As New TerminalComBanco, Sefaz As New ServicoSefazLocal(AddressOf CancelamentoNFCeTests.Sefaz)
            Dim Par = ServicoSefazLocal.Chaves()
            ' A fresh key pair goes into a certificate that PfxBytes packs with its private key;
            ' the company row below stores these bytes as its digital certificate.
            Dim Certificado = ServicoSefazLocal.PfxBytes(ServicoSefazLocal.Gerar(New Org.BouncyCastle.Asn1.X509.X509Name("CN=LOJA LTDA:11222333000181"), Par.Public, Nothing), Par.Private)
            Using Conexao As New SqlConnection(Banco.Servidor.StrSQL(Banco.BaseDados))
                Conexao.Open()
                ' Both parameters are added to every statement; a statement that does not use one
                ' still runs. Pre-sale 7 is a model 65 note with Chave as its key and an
                ' authorisation protocol, so it can be cancelled.
                For Each Comando In {"Update TAB_Cidades Set CodEstadoIBGE = 41 Where Cod = 1",
                                     "Update TAB_Empresas Set FusoHorario = '-03:00', TipoAmbienteNFE = 2, SenhaCertificadoDigital = 'teste', CertificadoDigitalBytes = @certificado Where Cod = 1",
                                     "Insert Into TAB_PreVenda (Cod, CodEmpresas, Modelo, NFeID, NFeProtocoloEnvio, NFeContingencia, EmailEnviado) Values (7, 1, '65', @chave, '141260000000001', 0, 0)"}
                    Using Sql As New SqlCommand(Comando, Conexao)
                        Sql.Parameters.AddWithValue("@certificado", Certificado)
                        Sql.Parameters.AddWithValue("@chave", Chave)
                        Sql.ExecuteNonQuery()
                    End Using
                Next
            End Using
            ' The terminal is entered only after the rows are written.
            Banco.Entra()

            Dim Retorno = New Jalritor.ERP.PDV.MOD_PDV().CancelarNFCe(7, "Venda digitada em duplicidade")

            Assert.DoesNotContain("Erro", Retorno)
            ' Exactly two requests: the status check comes first, so the event with the
            ' justification is the second one, at index 1.
            Assert.Equal(2, Sefaz.Pedidos.Count)
            Assert.Contains("<xJust>Venda digitada em duplicidade</xJust>", Sefaz.Pedidos(1))
            ' The protocol and event XML come from the service's reply, and one cancelled-note row
            ' must point back to pre-sale 7.
            Dim Venda = Banco.Db().GeraTabela("Select NFeProtocoloCancelamento, NFeXmlCancelamento From TAB_PreVenda Where Cod = 7", "tab").Rows(0)
            Assert.Equal("141260000000099", Venda("NFeProtocoloCancelamento"))
            Assert.Contains("<procEventoNFe", CStr(Venda("NFeXmlCancelamento")))
            Assert.Equal(1, Banco.Db().GeraTabela("Select Cod From TAB_NotasCanceladas Where CodPreVenda = 7", "tab").Rows.Count)
        End Using
    End Sub

End Class
