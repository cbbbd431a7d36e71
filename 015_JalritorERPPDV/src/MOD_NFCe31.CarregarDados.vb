' Builds an NFC-e entity from a stored pre-sale. CarregarDados reads the pre-sale header joined to
' its company, client, both cities and nature of operation, then its payment rows, then its item
' rows, and copies each into the NF_e entity passed by reference. For each item it sets ICMS
' fields from the stored values, computes PIS and COFINS, and adds them to running totals. For
' each payment it maps the stored payment code to the code written on the document and fills card
' or PIX data. It reuses the class's SQL member for every query, so the queries must run one after
' another.
Imports Evvavex.Util

Partial Public Class MOD_NFCe31


#Region "Carregar Dados da Nóta Fiscal de Consumidor"


    ''' <summary>
    ''' Fills dt with the header row and NFCe with everything needed to emit or reprint. It returns
    ''' an empty string on success. On the first failed check it returns a message starting with
    ''' "Erro:", and NFCe is left partly filled. Reemprimir makes it use the stored dates, protocol,
    ''' XML and access key instead of new ones.
    ''' </summary>
    Public Function CarregarDados(ByRef dt As DataTable, ByRef NFCe As NF_e.Entidade.NFe, CodPreVenda As Integer, Optional Reemprimir As Boolean = False) As String

        ' Every join below is INNER, so the query returns no row if the client, the client's city,
        ' the company, the company's city or the nature of operation is missing. In that case
        ' nothing is filled and "" is returned.
        SQL = "Select "
        SQL += " p.cod as cod, "
        SQL += " emp.Cod as CodEmpresas, "
        SQL += " isnull(emp.RazaoSocial,'') as RazaoSocial, "
        SQL += " isnull(emp.Descricao, '') as NomeFantasia, "
        SQL += " isnull(emp.CNPJ,'') as CNPJEmpresa, "
        SQL += " isnull(emp.Endereco,'') as EnderecoEmpresa, "
        ' A missing street number becomes '0' here, and that value is copied straight into
        ' Emit_Numero.
        SQL += " isnull(emp.EnderecoNr, '0')  as EnderecoNrEmpresa, "
        SQL += " isnull(emp.Bairro,'') as BairroEmpresa, "
        SQL += " isnull(emp.CEP,'') as CEPEmpresa, "
        SQL += " isnull(emp.telefone,'') as TelefoneEmpresa, "
        SQL += " isnull(emp.InscricaoEstadual,'') as IEEmpresa, "
        SQL += " isnull(emp.InscricaoMunicipal,'') as IMEmpresa, "
        SQL += " isnull(cidEmp.Descricao,'') as NomeCidadeEmpresa, "
        SQL += " isnull(cidEmp.Estado,'') as UFEmpresa, "
        SQL += " isnull(cidEmp.CodCidadeIBGE,0) as CidadeIBGEEmpresa, "
        SQL += " isnull(cidEmp.CodEstadoIBGE,0) as EstadoIBGEEmpresa, "
        SQL += " isnull(cidEmp.CodPaisIBGE,0) as PaisIBGEEmpresa, "
        ' These defaults apply when the company leaves the fields empty: time zone '-03:00' and
        ' environment 2, which in the NF-e standard is the homologation (test) environment.
        SQL += " isnull(emp.FusoHorario,'-03:00') as FusoHorario, "
        SQL += " isnull(emp.TipoAmbienteNFE,2) as TipoAmbienteNFE,"
        SQL += " isnull(emp.CRT,'') as CRTEmpresa, "
        SQL += " isnull(emp.UtilizarCSTPISCOFINS99EmissaoNFENFCE,0) as UtilizarCSTPISCOFINS99EmissaoNFENFCE, "
        SQL += " isnull(emp.CNAE,'') as CNAEEmpresa, "
        SQL += " isnull(emp.ListServLC116,'') as ListServLC116, "
        SQL += " isnull(emp.IdTokenNFCe,0) as IdTokenNFCe, "
        SQL += " isnull(emp.CSCNFCe,'') as CSCNFCe, "
        SQL += " isnull(emp.TipoEmissaoContingenciaNFCe, 0) as TipoEmissaoContingenciaNFCe, "
        SQL += " isnull(emp.OptanteROTST, 0) as OptanteROTST, "
        SQL += " isnull(emp.AliquotaPIS,0) as AliquotaPIS, "
        SQL += " isnull(emp.AliquotaCofins,0) as AliquotaCofins, "
        SQL += " isnull(emp.DiminuirValorICMSBaseCalculoPisCofinsSaida,0) as DiminuirValorICMSBaseCalculoPisCofinsSaida, "
        ' This is the only company/nature column without isnull. Its value is passed through Mid
        ' and TirarAcento when Ide_NaturezaOperacao is set.
        SQL += " nat.Descricao as NaturezaOperacao, "
        SQL += " isnull(nat.Pis,0) as NaturezaOperacaoPis, "
        SQL += " isnull(nat.Cofins,0) as NaturezaOperacaocofins, "
        SQL += " isnull(nat.CSTPis,'') as NaturezaOperacaocoCSTPis, "
        SQL += " isnull(nat.CSTCofins,'') as NaturezaOperacaocoCSTCofins, "
        SQL += " isnull(p.Serie,'') as Serie, "
        SQL += " isnull(p.Modelo,'') as Modelo, "
        SQL += " p.NumeroCupom, "
        SQL += " isnull(p.DataHoraFaturamento,'') as DataHoraFaturamento, "
        SQL += " isnull(p.Observacoes,'') as Observacoes, "
        SQL += " isnull(p.DescontoValor,0) as DescontoValor, "
        SQL += " isnull(p.AcrescimoValor,0) as AcrescimoValor, "
        SQL += " isnull(p.ValorTotalProdutos,0) as ValorTotalProdutos, "
        SQL += " isnull(p.ValorBaseICM,0) as ValorBaseICM, "
        SQL += " isnull(p.ValorICM,0) as ValorICM, "
        SQL += " isnull(p.ValorICMIsento,0) as ValorICMIsento, "
        SQL += " isnull(p.ValorICMOutras,0) as ValorICMOutras, "
        SQL += " isnull(p.ValorISSQN,0) as ValorISSQN, "
        SQL += " isnull(p.ValorTotalServicos,0) as ValorTotalServicos, "
        SQL += " isnull(p.ValorContabil,0) as ValorContabil, "
        SQL += " isnull(p.ValorFrete,0) as ValorFrete, "
        SQL += " isnull(p.DescricaoTransportador,'') as DescricaoTransportadorNF, "
        ' NaoEnviaCpfCnpjSefaz is read later as a boolean. When true, the client's registered
        ' CPF/CNPJ and address are replaced by the pre-sale's own fields.
        SQL += " isnull(p.NaoEnviaCpfCnpjSefaz,'') as NaoEnviaCpfCnpjSefaz, "
        SQL += " isnull(cli.CNPJ,'') as CNPJCliente, "
        SQL += " isnull(cli.CPF,'') as CPFCliente, "
        SQL += " isnull(cli.cod,0) as CodClientes, "
        SQL += " isnull(cli.Descricao,'') as NomeCliente, "
        SQL += " isnull(cli.Endereco,'') as EnderecoCliente, "
        SQL += " isnull(cli.Bairro,'') as BairroCliente, "
        SQL += " isnull(cli.CEP,'') as CEPCliente, "
        SQL += " isnull(p.DescricaoCliente,'') as ClientePreVenda, "
        SQL += " isnull(p.CNPJCPFCliente,'') as CNPJCPFClientePreVenda, "
        SQL += " isnull(cidcli.descricao,'') as NomeCidadeCliente, "
        SQL += " isnull(cidcli.Estado,'') as UFCliente, "
        SQL += " isnull(cidcli.CodCidadeIBGE,'') as CidadeIBGECliente, "
        SQL += " isnull(cidcli.CodEstadoIBGE,'') as EstadoIBGECliente, "
        SQL += " isnull(cidcli.CodPaisIBGE,'') as PaisIBGECliente, "
        SQL += " isnull(p.NFeID,'') as NFeID, "
        SQL += " isnull(p.NFeProtocoloEnvio,'') as NFeProtocoloEnvio, "
        SQL += " isnull(p.NFeLote,'') as NFeLote, "
        SQL += " isnull(p.NFeTipoAmbiente,'') as NFeTipoAmbiente, "
        SQL += " isnull(p.NFeContingencia,'') as NFeContingencia, "
        ' These stored NF-e fields matter only on reprint or in contingency: the stored receive
        ' date becomes DataHoraAutorizacao, and NFeID is used as the access key.
        SQL += " isnull(p.NFeDataRecebimento,'') as NFeDataRecebimento, "
        SQL += " isnull(p.CodFuncionarios, 0) as CodFuncionarios, "
        SQL += " isnull(p.CodNumericoChaveAcesso, 0) as CodNumericoChaveAcesso, "
        SQL += " isnull(p.NFeXMLDistribuicao,'') as NFeXMLDistribuicao, "
        SQL += " isnull(p.CFeNumero, 0) as CFeNumero, "
        SQL += " isnull(p.SerieEquipamentoSat, '') as SerieEquipamentoSat, "
        ' CfeAssinaturaQrCode falls back to 0, not an empty string, even though it is copied
        ' straight into a signature field.
        SQL += " isnull(p.CfeAssinaturaQrCode, 0) as CfeAssinaturaQrCode "

        SQL += " From TAB_PreVenda p "
        SQL += " INNER JOIN TAB_Clientes cli ON cli.cod = p.codClientes "
        SQL += " INNER JOIN TAB_Cidades cidCli ON cidCli.cod = cli.codCidades "
        SQL += " INNER JOIN TAB_Empresas emp ON emp.cod = p.codEmpresas "
        SQL += " INNER JOIN TAB_Cidades cidEmp ON cidEmp.cod = emp.codCidades "
        SQL += " INNER JOIN TAB_NaturezaOperacao nat on nat.Cod = p.CodNaturezaOperacao "
        ' CodPreVenda is an Integer, so the concatenated filter always holds a plain number.
        SQL += " Where p.cod = " & CodPreVenda


        dt = modiDB.GeraTabela(SQL, "tab")

        ' With no header row the function skips all filling and still returns "", so callers
        ' cannot tell it apart from success by the return value alone.
        If dt.Rows.Count > 0 Then

            ' Payment rows use LEFT joins, so a row with no card brand still appears, with empty
            ' brand text, TipoIntegrador 0 and the CNPJ empty. TransacaoPOS is re-aliased as
            ' TransacaoPOS1 so it does not clash with the same column inside ntpag.*.
            SQL = " Select ntpag.*, "
            SQL += " isnull(cli.CNPJ, '') as CNPJCredenciadora, "
            SQL += " isnull(bnd.Descricao, '') as Bandeira, "
            SQL += " isnull(bnd.TipoIntegrador,0) as TipoIntegrador, "
            SQL += " isnull(bnd.IdentificacaoTef, '') as IdentificacaoTEF, "
            SQL += " isnull(bnd.UtilizaTEF, '') as UtilizaTEF, "
            SQL += " isnull(ntpag.TransacaoPOS, 0) as TransacaoPOS1 "
            SQL += " From TAB_PreVendaTitulos ntpag "
            SQL += " Left Join TAB_BandeirasCartao bnd on ntpag.CodBandeirasCartao = bnd.Cod "
            SQL += " Left Join TAB_Clientes cli on bnd.CodClientes = cli.Cod "
            SQL += " Where CodPreVenda = " & CodPreVenda

            ' The payment table is loaded once, before the header loop. The header loop and the
            ' payment loop further down both read this same table.
            Dim dtPagto As DataTable = modiDB.GeraTabela(SQL, "tab")

            For Each prod As DataRow In dt.Rows

                ' The four Base* accumulators are declared inside the header loop, so they start
                ' at zero for each header row. They gather item PIS/COFINS for the ISSQN and ICMS
                ' totals.
                Dim BaseIssqn_ValorTotalServicosTributadoPis As Decimal = 0
                Dim BaseIssqn_ValorTotalServicosTributadoCofins As Decimal = 0
                Dim BaseIcms_ValorTotalProdutosTributadoPis As Decimal = 0
                Dim BaseIcms_ValorTotalProdutosTributadoCofins As Decimal = 0
                Dim Pis As Decimal = 0
                Dim PiAliq As Decimal = 0

                Dim TotalPisTributado As Decimal = 0
                Dim Cofi As Decimal = 0
                Dim CofiAliq As Decimal = 0
                Dim CofiOutr As Decimal = 0

                ' These flags come from the nature of operation and gate PIS and COFINS
                ' calculation. If a flag is false, a taxed item still gets its CST but a zero
                ' value.
                Dim UtilizaPis = ConversorHelper.Bool(prod.Item("NaturezaOperacaoPis"))
                Dim UtilizaCofins = ConversorHelper.Bool(prod.Item("NaturezaOperacaoCofins"))


                NFCe.XmlSalvarAquivo = False

                NFCe.modeloImpressora_NFCE = modiPDV.Configuracao.ModeloImpressora

                NFCe.Id = prod.Item("Cod")
                NFCe.CodEmpresas = prod.Item("CodEmpresas")
                ' The lot number is the four-digit current year, then the company code padded to
                ' two digits, then the pre-sale code padded to nine. For example, company 3 and
                ' pre-sale 1234 give the year followed by "03000001234". A company code above 99
                ' makes the string longer.
                NFCe.nrLote = Format(Now.Year, "0000") + Format(prod.Item("CodEmpresas"), "00") + Format(prod.Item("cod"), "000000000")
                NFCe.FusoHorario = prod.Item("FusoHorario")
                NFCe.FusoHorarioHorasVariacao = 0
                NFCe.CodIdToken = prod.Item("IDTokenNFCe")
                NFCe.CSC_EmpresaContribuinte = prod.Item("CSCNFCe")
                NFCe.TipoEmissaoContingenciaNFCe = prod.Item("TipoEmissaoContingenciaNFCe")
                NFCe.Ide_CodUFEmitente = prod.Item("EstadoIBGEEmpresa")
                NFCe.Ide_CodNumericoChaveAcesso = prod.Item("CodNumericoChaveAcesso")
                ' Mid(…, 1, 60) keeps at most the first 60 characters. Accents are removed after
                ' that cut.
                NFCe.Ide_NaturezaOperacao = TirarAcento(Mid(prod.Item("NaturezaOperacao"), 1, 60))
                Dim Cartao As Boolean = False
                Dim Dinheiro As Boolean = False

                If dtPagto.Select("CodFormasPagamento=1").Count > 0 Then Dinheiro = True
                If dtPagto.Select("CodFormasPagamento=3 or CodFormasPagamento=5").Count > 0 Then Cartao = True

                If Dinheiro Then NFCe.Ide_IndicadorFormaPgto = 0

                If Cartao Then NFCe.Ide_IndicadorFormaPgto = 1

                If Dinheiro And Cartao Then NFCe.Ide_IndicadorFormaPgto = 1


                NFCe.Ide_ModeloDocumento = prod.Item("Modelo")

                NFCe.Ide_Serie = RetornaZero(prod.Item("Serie"))
                NFCe.Ide_NumeroNF = prod.Item("NumeroCupom")

                ' A sale already in contingency (2), or a reprint, keeps its original billing time
                ' and its stored authorisation date.
                If RetornaZero(prod.Item("NFeContingencia")) = 2 Or Reemprimir Then

                    NFCe.Ide_DataHoraEmissao = prod.Item("DataHoraFaturamento")

                    NFCe.Ide_DataHoraSaidaEntrada = prod.Item("DataHoraFaturamento")

                    NFCe.DataHoraAutorizacao = prod.Item("NFeDataRecebimento")

                Else
                    If Format(CDate(prod.Item("DataHoraFaturamento")), "dd/MM/yyyy") <> Format(Now, "dd/MM/yyyy") Then

                        prod.Item("NFeContingencia") = 2
                        NFCe.Situacao = 4
                        NFCe.DataHoraAutorizacao = prod.Item("NFeDataRecebimento")
                    End If


                    NFCe.Ide_DataHoraEmissao = prod.Item("DataHoraFaturamento")
                    NFCe.Ide_DataHoraSaidaEntrada = prod.Item("DataHoraFaturamento")

                End If


                NFCe.Ide_TipoOperacao = 1

                ' Same IBGE state code for company and client gives 1 (internal). A client state
                ' of "EX" gives 3 (foreign). Any other difference gives 2 (interstate).
                If prod.Item("EstadoIBGEEmpresa") = prod.Item("EstadoIBGECliente") Then
                    NFCe.Ide_IdentLocalDestino = 1
                Else
                    If prod.Item("UFCliente").ToString().ToUpper.Equals("EX") Then
                        NFCe.Ide_IdentLocalDestino = 3
                    Else
                        NFCe.Ide_IdentLocalDestino = 2
                    End If
                End If


                NFCe.Ide_CodMunicipioGerador = prod.Item("CidadeIBGEEmpresa")

                ' In the NF-e standard, print type 4 is the NFC-e DANFE layout.
                NFCe.Ide_TipoImpressao = 4

                ' Contingency 2 selects emission type 9 (offline NFC-e). The contingency entry
                ' time is copied from the emission time set above, so this must run after that
                ' block.
                If RetornaZero(prod.Item("NFeContingencia")) = 2 Then

                    NFCe.Ide_TipoEmissao = 9
                    NFCe.Ide_DataHoraEntradaContig = NFCe.Ide_DataHoraEmissao
                    NFCe.Ide_JustificativaContig = "Sem conexao com a internet"
                Else
                    NFCe.Ide_TipoEmissao = 1
                End If


                NFCe.Ide_Ambiente = prod.Item("TipoAmbienteNFE")
                NFCe.Ide_FinalidadeNFe = 1
                NFCe.Ide_Final = 1
                NFCe.Ide_ProcessoNFe = 0
                NFCe.Ide_VersaoProcesso = 1

                ' These SAT fields are copied as stored. The header query gives 0 or "" when they
                ' are null.
                NFCe.Ide_NumeroCFe = prod.Item("CFeNumero")

                NFCe.Ide_SerieSat = prod.Item("SerieEquipamentoSat")
                NFCe.Ide_AssinaturaQRCODE = prod.Item("CfeAssinaturaQrCode")

                ' Reads the field from TAB_ConfiguradorGeral row Cod 1, the same row that the
                ' later configuration look-ups read.
                NFCe.NaoImprimirDescontosProdutosDanfeNfce = ConversorHelper.Bool(modiPDV.PegaCampo("TAB_ConfiguradorGeral", "NaoImprimirDescontosProdutosDanfeNfce", 1, "", "Cod"))

                NFCe.Emit_CNPJ = prod.Item("CNPJEmpresa")

                ' Ampersands are escaped before the 60-character cut, so each & counts as five
                ' characters. A 58-character name with one & becomes 62 characters and loses its
                ' last two.
                NFCe.Emit_NomeRazaoSocial = TirarAcento(Mid(Replace(prod.Item("RazaoSocial"), "&", "&amp;"), 1, 60))


                NFCe.Emit_NomeFantasia = TirarAcento(Mid(Replace(prod.Item("NomeFantasia"), "&", "&amp;"), 1, 60))


                NFCe.Emit_Logradouro = TirarAcento(prod.Item("EnderecoEmpresa"))
                NFCe.Emit_Numero = prod.Item("EnderecoNrEmpresa")
                NFCe.Emit_Complemento = String.Empty
                NFCe.Emit_Bairro = TirarAcento(prod.Item("BairroEmpresa"))
                NFCe.Emit_CodMunicipio = prod.Item("CidadeIBGEEmpresa")
                NFCe.Emit_NomeMunicipio = TirarAcento(prod.Item("NomeCidadeEmpresa"))
                NFCe.Emit_SiglaUF = prod.Item("UFEmpresa").ToString.ToUpper
                ' The CEP and the phone number keep only their digits. The DDD is always sent
                ' empty.
                NFCe.Emit_CEP = SomenteNumeros(prod.Item("CEPEmpresa"))
                NFCe.Emit_CodPais = prod.Item("PaisIBGEEmpresa")

                NFCe.Emit_DDD = String.Empty
                NFCe.Emit_Telefone = SomenteNumeros(prod.Item("TelefoneEmpresa"))

                NFCe.Emit_InscricaoEstadual = prod.Item("IEEmpresa")
                NFCe.Emit_InscricaoMunicipal = prod.Item("IMEmpresa")
                NFCe.Emit_CNAE = prod.Item("CNAEEmpresa")
                NFCe.Emit_CodigoRegimeTributario = prod.Item("CRTEmpresa")
                NFCe.Emit_OptanteROTST = ConversorHelper.Bool(prod.Item("OptanteROTST"))

                ' This check runs before any item or payment is read. An empty CRT stops emission,
                ' but the identification and issuer fields above are already set on NFCe.
                If String.IsNullOrEmpty(NFCe.Emit_CodigoRegimeTributario) Then Return "Erro: CRT (Código do Regime tributário) não informado no cadastro da empresa! Verifique."

                NFCe.Emit_UtilizarCSTPISCOFINS99EmissaoNFENFCE = prod.Item("UtilizarCSTPISCOFINS99EmissaoNFENFCE")

                ' The client code is added after the name, then the result is cut to 60
                ' characters. A long name therefore loses its end, and can lose the code too.
                NFCe.Dest_NomeRazaoSocial = TirarAcento(Mid(prod.Item("NomeCliente") & " - " & prod.Item("CodClientes"), 1, 60))

                ' For the final-consumer client, or when the pre-sale asks not to send the
                ' document number, the name and CPF/CNPJ come from the pre-sale fields and no
                ' address is sent.
                If Configuracao.CodClientesConsumidorFinal = RetornaZero(prod.Item("CodClientes")) Or ConversorHelper.Bool(prod.Item("NaoEnviaCpfCnpjSefaz")) Then

                    If modiPDV.RetornaBranco(prod.Item("ClientePreVenda")) <> "" Then
                        NFCe.Dest_NomeRazaoSocial = TirarAcento(Mid(prod.Item("ClientePreVenda") & " - " & prod.Item("CodClientes"), 1, 60))
                    End If

                    If SomenteNumeros(prod.Item("CNPJCPFClientePreVenda")) <> "" Then
                        ' After the non-digits are removed, more than 11 digits is treated as a
                        ' CNPJ. For example, "12.345.678/0001-90" gives 14 digits and a CNPJ,
                        ' while "123.456.789-01" gives 11 digits and a CPF.
                        If SomenteNumeros(prod.Item("CNPJCPFClientePreVenda")).Length > 11 Then
                            NFCe.Dest_CNPJ = SomenteNumeros(prod.Item("CNPJCPFClientePreVenda"))
                            NFCe.Dest_CPF = String.Empty
                        Else
                            NFCe.Dest_CNPJ = String.Empty
                            NFCe.Dest_CPF = SomenteNumeros(prod.Item("CNPJCPFClientePreVenda"))
                        End If
                    Else
                        NFCe.Dest_CNPJ = String.Empty
                        NFCe.Dest_CPF = String.Empty
                    End If

                    NFCe.Dest_Logradouro = String.Empty
                    NFCe.Dest_Numero = "0"
                    NFCe.Dest_Complemento = String.Empty
                    NFCe.Dest_Bairro = String.Empty
                    NFCe.Dest_CEP = String.Empty

                Else

                    ' The registered client's CNPJ and CPF are both sent, digits only. The street
                    ' number is fixed at "0" in both branches.
                    NFCe.Dest_CNPJ = SomenteNumeros(prod.Item("CNPJCliente"))

                    NFCe.Dest_CPF = SomenteNumeros(prod.Item("CPFCliente"))

                    NFCe.Dest_Logradouro = TirarAcento(prod.Item("EnderecoCliente"))

                    NFCe.Dest_Numero = "0"

                    NFCe.Dest_Complemento = String.Empty

                    NFCe.Dest_Bairro = TirarAcento(prod.Item("BairroCliente"))

                    NFCe.Dest_CEP = SomenteNumeros(prod.Item("CepCliente"))

                End If

                ' The city, state and country always come from the registered client's city, even
                ' when the name and document come from the pre-sale.
                NFCe.Dest_CodMunicipio = prod.Item("CidadeIBGECliente")
                NFCe.Dest_NomeMunicipio = TirarAcento(prod.Item("NomeCidadeCliente"))
                NFCe.Dest_SiglaUF = prod.Item("UFCliente").ToString.ToUpper
                NFCe.Dest_CodPais = prod.Item("PaisIBGECliente")
                NFCe.Dest_DDD = String.Empty

                NFCe.Dest_Telefone = String.Empty
                ' The recipient is always marked as not a contributor, and no state registration
                ' is sent.
                NFCe.Dest_IndicadorIE = 9 'Não Contribuinte, que não se enquadre nas categorias anteriores
                NFCe.Dest_InscricaoEstadual = String.Empty

                Dim ImprimirMarcaValorMenorITabela As Object = modiPDV.PegaCampo("TAB_ConfiguradorGeral", "ImprimirMarcacaoProdutoValorMenorTabelaPreco", 1, "", "Cod")

                SQL = " Select prod.Cod as CodProdutos, "

                SQL += " prod.Descricao as Descricao, "
                SQL += " isnull(prod.referencia,'') as Referencia, "
                SQL += " isnull(it.DescricaoProduto,'') as DescricaoProduto, "
                SQL += " isnull(it.ObservacoesNF,0) as ObservacoesNF,"
                SQL += " it.Quantidade, "
                SQL += " it.Preco, "
                If ImprimirMarcaValorMenorITabela Then
                    ' The net unit price is the price minus the discount spread over the quantity.
                    ' For example, price 10, discount 2 and quantity 4 give 9.5.
                    SQL += " isnull(it.Preco,0)"
                    SQL += " - (isnull(it.DescontoValor,0)/it.Quantidade) "
                    SQL += " as ValorUnitarioLiquido, "
                    SQL += " isnull(it.PrecoTabela, 0) as PrecoTabela, "
                End If
                SQL += " '0' as Servico, "
                SQL += " isnull(it.DescontoValor,0) as DescontoValor, "
                SQL += " isnull(it.AcrescimoValor,0) as Acrescimovalor, "
                SQL += " isnull(it.ValorFrete,0) as ValorFrete, "
                SQL += " it.Total, "
                SQL += " it.ST, "
                SQL += " it.CSOSN, "
                SQL += " isnull(it.PercentualAliquotaICM,0) as PercentualAliquotaICM, "
                SQL += " isnull(it.ValorBase,0) as ValorBase, "
                SQL += " isnull(it.ValorICM,0) as ValorICM, "
                SQL += " isnull(it.ValorIsentoICM,0) as ValorIsentoICM, "
                SQL += " isnull(it.ValorOutrasICM,0) as ValorOutrasICM, "
                SQL += " isnull(it.ValorISSQN,0) as ValorISSQN, "
                SQL += " isnull(it.AliqISSQN,0) as AliqISSQN, "
                SQL += " it.CFOP, "
                SQL += " isnull(it.ValorTotalTributosFederal, 0) as ValorTotalTributosFederal, "
                SQL += " isnull(it.ValorTotalTributosEstadual, 0) as ValorTotalTributosEstadual, "
                SQL += " isnull(it.ValorTotalTributosMunicipal, 0) as ValorTotalTributosMunicipal, "


                SQL += " isnull(prod.Referencia,'') as Referencia, "
                SQL += " isnull(prod.NCM,'') as NCM, "
                SQL += " isnull(prod.CEST,'') as CEST, "
                SQL += " isnull(prod.ListServLC116,'') as ListServLC116, "
                SQL += " isnull(prod.UnidadeVenda,'') as Unidade,"
                ' The company-specific origin from TAB_ProdutosOrigemEmpresa wins. If there is
                ' none, the product's own origin is used, and 0 if that is null too.
                SQL += " Isnull((select Origem From TAB_ProdutosOrigemEmpresa poe Where poe.CodProdutos = prod.Cod And poe.CodEmpresas = p.codEmpresas), isnull(prod.Origem,0)) as Origem,"


                SQL += " it.PercentualAliquotaICMEfetivo,"
                SQL += " it.ValorBaseICMEfetivo,"
                SQL += " it.ValorICMEfetivo,"

                SQL += " isnull(it.CodigoBeneficioFiscalReducaoBaseCalculo,'') as CodigoBeneficioFiscalReducaoBaseCalculo ,"

                SQL += " isnull(it.PercentualCreditoPresumido,0) as PercentualCreditoPresumido,"
                SQL += " isnull(it.CodigoCreditoPresumido,'') as CodigoCreditoPresumido ,"

                SQL += " isnull(prod.PisCofins,0) as PisCofins, "

                SQL += " isnull(prod.AliquotaPis,0) as AliquotaPis, "
                SQL += " isnull(prod.CSTPisSaida,0) as CSTPis, "

                SQL += " isnull(prod.AliquotaCofins,0) as AliquotaCofins, "
                SQL += " isnull(prod.CSTCofinsSaida,0) as CSTCofins, "

                ' Barcode type 0 fills the taxable EAN, type 1 the commercial EAN and type 2 the
                ' internal code. Any type with no row gives ''.
                SQL += " isnull((select top 1 bar.codigoBarra from tab_produtosCodigoBarra bar where bar.codprodutos = it.codProdutos and tipo = 0),'') as codigoBarrasEANTrib,"
                SQL += " isnull((select top 1 bar.codigoBarra from tab_produtosCodigoBarra bar where bar.codprodutos = it.codProdutos and tipo = 1),'') as codigoBarrasEAN,"
                SQL += " isnull((select top 1 bar.codigoBarra from tab_produtosCodigoBarra bar where bar.codprodutos = it.codProdutos and tipo = 2),'') as codigoBarrasInterno,"

                SQL += " isnull(prod.ProdutoSemGTIN,0) as ProdutoSemGTIN, "

                SQL += " it.Cod as CodPreVendaItens, "
                SQL += " isnull(prod.ControlarLote, 0) as ControlarLote "

                SQL += " FROM TAB_PreVenda p "
                SQL += " inner Join TAB_PreVendaItens it on it.CodPreVenda = p.cod "
                SQL += " INNER JOIN TAB_Produtos prod on prod.cod = it.codProdutos "

                SQL += " Where p.Cod = " & CodPreVenda

                Dim dtItens As DataTable = New DataTable
                dtItens = modiDB.GeraTabela(SQL, "dtItens")

                ' Item numbers start at 1 and increase by one per row in the order the query
                ' returns the rows.
                Dim Item As Integer = 0

                For Each item_prod As DataRow In dtItens.Rows
                    Item = Item + 1
                    ' Pis, Cofi and their bases are declared outside this loop. Resetting them
                    ' here keeps an item with no PIS/COFINS calculation from inheriting the
                    ' previous item's values.
                    Pis = 0
                    PiAliq = 0
                    TotalPisTributado = 0
                    Cofi = 0
                    CofiAliq = 0
                    CofiOutr = 0
                    Dim NFCeItem As New NF_e.Entidade.NFeItem

                    NFCeItem.Prod_Codigo = modiPDV.RetornaCodigoProdutoReferencia(item_prod.Item("CodProdutos"), item_prod.Item("Referencia"))
                    NFCeItem.NumeroSequencialItem = Item
                    NFCeItem.Prod_CodigoEAN = SomenteNumeros(item_prod.Item("codigoBarrasEAN"))
                    NFCeItem.Prod_CodEANTrib = SomenteNumeros(item_prod.Item("codigoBarrasEANTrib"))
                    NFCeItem.Prod_cBarra = SomenteNumeros(item_prod.Item("codigoBarrasInterno"))
                    NFCeItem.Prod_cBarraTrib = SomenteNumeros(item_prod.Item("codigoBarrasInterno"))
                    NFCeItem.Prod_ProdutoSemGTIN = ConversorHelper.Bool(item_prod.Item("ProdutoSemGTIN"))

                    ' The description typed on the sale item replaces the product's registered
                    ' description when it is not empty.
                    If Not String.IsNullOrEmpty(item_prod.Item("DescricaoProduto")) Then
                        NFCeItem.Prod_Descricao = item_prod.Item("DescricaoProduto")
                    Else
                        NFCeItem.Prod_Descricao = item_prod.Item("Descricao")

                    End If

                    ' AndAlso stops ValorUnitarioLiquido from being read when the flag is off and
                    ' the column was not selected. In the 9.5 example, a table price of 10 puts a
                    ' "*" before the description.
                    If ImprimirMarcaValorMenorITabela AndAlso item_prod.Item("ValorUnitarioLiquido") < ConversorHelper.Decimal(item_prod.Item("PrecoTabela")) Then

                        NFCeItem.Prod_Descricao = "*" & NFCeItem.Prod_Descricao

                    End If
                    NFCeItem.Prod_Descricao = RetiraCaracteresEspeciais(TirarAcento(NFCeItem.Prod_Descricao), 0, "")
                    NFCeItem.Prod_NCM = item_prod.Item("NCM")
                    If String.IsNullOrEmpty(NFCeItem.Prod_NCM) Then
                        Return "Erro: NCM não informado no cadastro do produto código " & NFCeItem.Prod_Codigo & ", verifique."
                    End If
                    NFCeItem.Prod_CEST = item_prod.Item("CEST")
                    NFCeItem.Prod_CFOP = RetornaZero(item_prod.Item("CFOP"))


                    NFCeItem.Prod_UnidadeComercial = item_prod.Item("Unidade")

                    NFCeItem.Prod_CodigoBeneficioFiscalReducaoBaseCalculo = ConversorHelper.String(item_prod.Item("CodigoBeneficioFiscalReducaoBaseCalculo"))

                    NFCeItem.Prod_PercentualCreditoPresumido = ConversorHelper.Decimal(item_prod.Item("PercentualCreditoPresumido"))

                    ' The presumed credit value is the item total times the percentage divided by
                    ' 100. For example, total 200 at 5 gives 10.
                    NFCeItem.Prod_ValorCreditoPresumido = ConversorHelper.Decimal(item_prod.Item("Total")) * ConversorHelper.Decimal(item_prod.Item("PercentualCreditoPresumido")) / 100

                    NFCeItem.Prod_CodigoCreditoPresumido = ConversorHelper.String(item_prod.Item("CodigoCreditoPresumido"))


                    ' An empty unit or a purely numeric one is rejected. "UN" passes; "1" stops
                    ' emission and names the product code.
                    If String.IsNullOrEmpty(NFCeItem.Prod_UnidadeComercial) Or Microsoft.VisualBasic.IsNumeric(NFCeItem.Prod_UnidadeComercial) Then
                        Return "Erro: Unidade de Venda inválida no produto [" & NFCeItem.Prod_Codigo & "], verifique."
                    End If

                    NFCeItem.Prod_QuantidadeComercial = item_prod.Item("Quantidade")
                    NFCeItem.Prod_ValorUnitario = item_prod.Item("Preco")
                    NFCeItem.Prod_ValorTotalProdutos = item_prod.Item("Total")


                    NFCeItem.Prod_UnidadeTributavel = item_prod.Item("Unidade")

                    NFCeItem.Prod_QuantidadeTributavel = item_prod.Item("Quantidade")
                    NFCeItem.Prod_ValorUnitarioTrib = item_prod.Item("Preco")
                    NFCeItem.Prod_ValorTotalFrete = RetornaZero(item_prod.Item("ValorFrete"))
                    NFCeItem.Prod_ValorTotalDesconto = RetornaZero(item_prod.Item("DescontoValor"))
                    NFCeItem.Prod_ValorOutro = RetornaZero(item_prod.Item("AcrescimoValor"))
                    NFCeItem.Prod_IndicadorTotal = 1 ' Valor do item (prod.vProd) entra no valor total da NF-e (total.vProd)
                    NFCeItem.Prod_InfoAdicionais = RetornaBranco(item_prod.Item("ObservacoesNF"))
                    NFCeItem.Prod_InfoAdicionais = TirarAcento(NFCeItem.Prod_InfoAdicionais)
                    NFCeItem.Prod_InfoAdicionais = Trim(RetiraCaracteresEspeciais(NFCeItem.Prod_InfoAdicionais, 0, ""))
                    ' Line feeds are replaced before CRLF, so the CRLF replacement never matches
                    ' and each CRLF becomes two spaces.
                    NFCeItem.Prod_InfoAdicionais = NFCeItem.Prod_InfoAdicionais.Replace("#", "").Replace("&", "").Replace("*", "").Replace("'", "").Replace("""", "").Replace(vbLf, " ").Replace(vbCr, " ").Replace(vbCrLf, " ")
                    Dim PisECOfinsDentroDoPrecoProduto = False

                    ' A service row takes its ISSQN base from the item total, clears the base when
                    ' the ISS value is zero, and uses the product's service-list code if it has
                    ' one, otherwise the company's. It marks ICMS and IPI CST as -1.
                    If RetornaZero(item_prod.Item("Servico")) = 1 Then ' SERVIÇO

                        NFCeItem.Prod_Issqn_ValorBC = item_prod.Item("Total")
                        NFCeItem.Prod_Issqn_ValorAliquota = item_prod.Item("AliqISSQN")
                        NFCeItem.Prod_Issqn_Valor = item_prod.Item("ValorISSQN")
                        If NFCeItem.Prod_Issqn_Valor = 0 Then
                            NFCeItem.Prod_Issqn_ValorBC = 0
                        End If
                        NFCeItem.Prod_Issqn_ValorRetencao = 0 ' Valor do ISS retido (Deve ser preenchida somente quando o ISS for retido pelo TOMADOR DO SERVIÇO
                        NFCeItem.Prod_Issqn_CodMunGerador = prod.Item("CidadeIBGEEmpresa") ' CÓDIGO DO MUNICÍPIO DE OCORRÊNCIA DO FATO GERADOR DO ISSQN
                        NFCeItem.Prod_Issqn_CodListServ = IIf(item_prod.Item("ListServLC116") <> "", item_prod.Item("ListServLC116"), prod.Item("ListServLC116"))
                        NFCeItem.Prod_Issqn_CodListServ = SomenteNumeros(NFCeItem.Prod_Issqn_CodListServ)
                        NFCeItem.Prod_Issqn_IndISS = 3
                        NFCeItem.Prod_Issqn_IndIncentivo = 2  ' Sem incentivo Fiscal
                        NFCeItem.Prod_IcmsCst = -1
                        NFCeItem.Prod_IpiCST = -1
                        PisECOfinsDentroDoPrecoProduto = True
                        NFCeItem.Prod_Servico = True


                    Else

                        ' Under CRT 1 the ICMS code comes from CSOSN and the origin comes from
                        ' Origem. Under any other CRT both come from the ST column.
                        If NFCe.Emit_CodigoRegimeTributario = 1 Then

                            If item_prod.Item("CSOSN") = "" Or item_prod.Item("CSOSN") = "0" Then

                                Return "Erro: Código do CSOSN não informado, verifique. Produto: " & NFCeItem.Prod_Codigo
                            End If

                            NFCeItem.Prod_IcmsCst = item_prod.Item("CSOSN")
                            NFCeItem.Prod_IcmsOrig = item_prod.Item("Origem")
                        Else

                            ' ST holds the origin digit followed by the two-digit CST. For
                            ' example, "060" gives origin "0" and CST "60". An empty or "0" CST
                            ' stops emission.
                            If (Mid(item_prod.Item("ST"), 2, 2)) = "" Or Mid(item_prod.Item("ST"), 2, 2) = "0" Then

                                Return "Erro: Código do CST não informado, verifique. Produto: " & NFCeItem.Prod_Codigo
                            End If

                            NFCeItem.Prod_IcmsCst = Mid(item_prod.Item("ST"), 2, 2)
                            NFCeItem.Prod_IcmsOrig = Mid(modiPDV.RetornaBranco(item_prod.Item("ST")), 1, 1)
                        End If


                        NFCeItem.Prod_IcmsModBaseCalculo = 3
                        NFCeItem.Prod_IcmsMotDes = 0
                        NFCeItem.Prod_IcmsValorDes = 0

                        ' This is the base as a percentage of the item total. For example, base 80
                        ' on total 100 gives 80, and a zero base gives 0.
                        If item_prod.Item("ValorBase") > 0 Then
                            NFCeItem.Prod_IcmsPercReducaoBC = (item_prod.Item("ValorBase") / item_prod.Item("Total")) * 100
                        Else
                            NFCeItem.Prod_IcmsPercReducaoBC = 0
                        End If

                        NFCeItem.Prod_IcmsValorBC = RetornaZero(item_prod.Item("ValorBase"))
                        NFCeItem.Prod_IcmsAliquota = RetornaZero(item_prod.Item("PercentualAliquotaICM"))
                        NFCeItem.Prod_IcmsValor = RetornaZero(item_prod.Item("ValorICM"))
                        NFCeItem.Prod_IcmsAliqCredSN = 0
                        NFCeItem.Prod_IcmsValorCredSN = 0

                        NFCeItem.Prod_IcmsPercAliquotaEfetivo = RetornaZero(item_prod.Item("PercentualAliquotaICMEfetivo"))
                        NFCeItem.Prod_IcmsValorBaseEfetivo = RetornaZero(item_prod.Item("ValorBaseICMEfetivo"))
                        NFCeItem.Prod_IcmsValorEfetivo = RetornaZero(item_prod.Item("ValorICMEfetivo"))
                        NFCeItem.Prod_IcmsPercReducaoValorBaseEfetivo = 0


                        NFCeItem.Prod_IpiCST = -1
                    End If



                    If NFCe.Emit_CodigoRegimeTributario = 1 Then 'SIMPLES NACIONAL

                        ' Under Simples Nacional the CST is 99 when the company flag is set or the
                        ' product CST is 0. Otherwise the product CST is used, and every
                        ' PIS/COFINS value and base is zero.
                        If NFCe.Emit_UtilizarCSTPISCOFINS99EmissaoNFENFCE Then
                            NFCeItem.Prod_PisCst = "99"
                            NFCeItem.Prod_CofinsCst = "99"

                        Else
                            If RetornaZero(item_prod.Item("CSTPis")) = 0 Then
                                NFCeItem.Prod_PisCst = "99"
                            Else
                                NFCeItem.Prod_PisCst = RetornaZero(item_prod.Item("CSTPis"))
                            End If

                            If RetornaZero(item_prod.Item("CSTCofins")) = 0 Then
                                NFCeItem.Prod_CofinsCst = "99"
                            Else
                                NFCeItem.Prod_CofinsCst = RetornaZero(item_prod.Item("CSTCofins"))
                            End If
                        End If




                        NFCeItem.Prod_Pis_Valor = 0
                        NFCeItem.Prod_PisAliq_ValorBC = 0
                        NFCeItem.Prod_PisAliq_PercAliquota = 0
                        NFCeItem.Prod_PisOut_PercAliquota = 0
                        NFCeItem.Prod_PisOut_ValorBC = 0

                        NFCeItem.Prod_Cofins_Valor = 0
                        NFCeItem.Prod_CofinsAliq_ValorBC = 0
                        NFCeItem.Prod_CofinsAliq_PercAliquota = 0
                        NFCeItem.Prod_CofinsOut_ValorBC = 0
                        NFCeItem.Prod_CofinsOut_PercAliq = 0


                    Else

                        ' The CST comes first from the nature of operation, then from the product,
                        ' and falls back to "99".
                        If RetornaZero(prod.Item("NaturezaOperacaocoCSTPis")) > 0 Then
                            NFCeItem.Prod_PisCst = prod.Item("NaturezaOperacaocoCSTPis")
                        ElseIf RetornaZero(item_prod.Item("CSTPis")) > 0 Then
                            NFCeItem.Prod_PisCst = item_prod.Item("CSTPis")
                        Else
                            NFCeItem.Prod_PisCst = "99"
                        End If


                        ' These CSTs send no PIS, so the value, base and rate are forced to zero
                        ' even when the product is marked as taxed.
                        If NFCeItem.Prod_PisCst = "70" OrElse
                            NFCeItem.Prod_PisCst = "71" OrElse
                            NFCeItem.Prod_PisCst = "72" OrElse
                            NFCeItem.Prod_PisCst = "73" OrElse
                            NFCeItem.Prod_PisCst = "74" OrElse
                            NFCeItem.Prod_PisCst = "75" OrElse
                            NFCeItem.Prod_PisCst = "78" OrElse
                            NFCeItem.Prod_PisCst = "04" OrElse
                            NFCeItem.Prod_PisCst = "06" OrElse
                            NFCeItem.Prod_PisCst = "07" OrElse
                            NFCeItem.Prod_PisCst = "08" OrElse
                            NFCeItem.Prod_PisCst = "09" OrElse
                            NFCeItem.Prod_PisCst = "49" Then


                            Pis = 0
                            TotalPisTributado = 0
                            PiAliq = 0

                        ElseIf RetornaZero(item_prod.Item("PisCofins")) > 0 AndAlso UtilizaPis Then

                            ' The product rate wins, and the company rate is used when the product
                            ' rate is zero.
                            If RetornaZero(item_prod.Item("AliquotaPIS")) > 0 Then
                                PiAliq = item_prod.Item("AliquotaPIS")
                            Else
                                PiAliq = prod.Item("AliquotaPIS")
                            End If

                            ' The base is the item total minus the discount, then minus the
                            ' freight, but only while the base is still positive, then minus ICMS
                            ' if the company asks for it. For example, total 100, discount 10,
                            ' freight 5, ICMS 18 and rate 1.65 give a base of 67 and a PIS of
                            ' 1.1055, rounded to 1.11.
                            TotalPisTributado = NFCeItem.Prod_ValorTotalProdutos

                            If NFCeItem.Prod_ValorTotalDesconto > 0 Then

                                TotalPisTributado = TotalPisTributado - NFCeItem.Prod_ValorTotalDesconto

                            End If
                            If TotalPisTributado > 0 And NFCeItem.Prod_ValorTotalFrete > 0 Then

                                TotalPisTributado = TotalPisTributado - NFCeItem.Prod_ValorTotalFrete

                            End If

                            If ConversorHelper.Bool(prod.Item("DiminuirValorICMSBaseCalculoPisCofinsSaida")) Then

                                TotalPisTributado = TotalPisTributado - NFCeItem.Prod_IcmsValor
                            End If


                            Pis = ConversorHelper.Round((TotalPisTributado * PiAliq) / 100, 2)

                        End If


                        NFCeItem.Prod_Pis_Valor = Pis
                        NFCeItem.Prod_PisAliq_ValorBC = TotalPisTributado
                        NFCeItem.Prod_PisAliq_PercAliquota = PiAliq

                        ' The same base and rate go into both the rated and the "other" PIS
                        ' groups, so either group the entity writes holds the same figures.
                        NFCeItem.Prod_PisOut_PercAliquota = PiAliq
                        NFCeItem.Prod_PisOut_ValorBC = TotalPisTributado
                        ' COFINS picks its CST the same way PIS does: nature of operation, then
                        ' product, then "99".
                        If RetornaZero(prod.Item("NaturezaOperacaocoCSTCofins")) > 0 Then
                            NFCeItem.Prod_CofinsCst = prod.Item("NaturezaOperacaocoCSTCofins")

                        ElseIf RetornaZero(item_prod.Item("CSTCofins")) > 0 Then
                            NFCeItem.Prod_CofinsCst = item_prod.Item("CSTCofins")
                        Else
                            NFCeItem.Prod_CofinsCst = "99"
                        End If


                        If NFCeItem.Prod_CofinsCst = "70" OrElse
                            NFCeItem.Prod_CofinsCst = "71" OrElse
                            NFCeItem.Prod_CofinsCst = "72" OrElse
                            NFCeItem.Prod_CofinsCst = "73" OrElse
                            NFCeItem.Prod_CofinsCst = "74" OrElse
                            NFCeItem.Prod_CofinsCst = "75" OrElse
                            NFCeItem.Prod_CofinsCst = "78" OrElse
                            NFCeItem.Prod_CofinsCst = "04" OrElse
                            NFCeItem.Prod_CofinsCst = "06" OrElse
                            NFCeItem.Prod_CofinsCst = "07" OrElse
                            NFCeItem.Prod_CofinsCst = "08" OrElse
                            NFCeItem.Prod_CofinsCst = "09" OrElse
                            NFCeItem.Prod_CofinsCst = "49" Then


                            ' For these CSTs the item's COFINS fields are not assigned here, so
                            ' they keep the values a new NFeItem starts with.
                            CofiAliq = 0
                            CofiOutr = 0
                            Cofi = 0

                        Else

                            If RetornaZero(item_prod.Item("PisCofins")) > 0 AndAlso UtilizaCofins Then

                                If RetornaZero(item_prod.Item("AliquotaCofins")) > 0 Then
                                    CofiAliq = item_prod.Item("AliquotaCofins")
                                Else
                                    CofiAliq = prod.Item("AliquotaCofins")
                                End If

                                ' The COFINS base is built the same way as the PIS base. With the
                                ' same figures and a rate of 7.6, the base is 67 and the COFINS is
                                ' 5.092, rounded to 5.09.
                                CofiOutr = NFCeItem.Prod_ValorTotalProdutos


                                If NFCeItem.Prod_ValorTotalDesconto > 0 Then

                                    CofiOutr = CofiOutr - NFCeItem.Prod_ValorTotalDesconto

                                End If

                                If CofiOutr > 0 And NFCeItem.Prod_ValorTotalFrete > 0 Then

                                    CofiOutr = CofiOutr - NFCeItem.Prod_ValorTotalFrete

                                End If

                                If ConversorHelper.Bool(prod.Item("DiminuirValorICMSBaseCalculoPisCofinsSaida")) Then

                                    CofiOutr = CofiOutr - NFCeItem.Prod_IcmsValor
                                End If


                                Cofi = ConversorHelper.Round((CofiOutr * CofiAliq) / 100, 2)

                            End If


                            NFCeItem.Prod_Cofins_Valor = Cofi

                            NFCeItem.Prod_CofinsAliq_ValorBC = CofiOutr

                            NFCeItem.Prod_CofinsAliq_PercAliquota = CofiAliq
                            NFCeItem.Prod_CofinsOut_PercAliq = CofiAliq
                            NFCeItem.Prod_CofinsOut_ValorBC = CofiOutr

                        End If

                    End If

                    ' The quantity-based and ST variants of PIS and COFINS are always zero.
                    NFCeItem.Prod_PisQ_QuantBCProd = 0
                    NFCeItem.Prod_PisQ_ValorAliquota = 0

                    NFCeItem.Prod_PisST_ValorBC = 0
                    NFCeItem.Prod_PisST_PercAliquota = 0
                    NFCeItem.Prod_PisST_QtdBCProd = 0
                    NFCeItem.Prod_PisST_ValorAliquota = 0
                    NFCeItem.Prod_PisST_Valor = 0

                    NFCeItem.Prod_CofinsQ_ValorAliProd = 0
                    NFCeItem.Prod_CofinsQ_QuantBCProd = 0

                    NFCeItem.Prod_CofinsST_ValorBC = 0
                    NFCeItem.Prod_CofinsST_PercAliquota = 0
                    NFCeItem.Prod_CofinsST_ValorAliquota = 0
                    NFCeItem.Prod_CofinsST_Valor = 0
                    NFCeItem.Prod_CofinsST_QtdBCProd = 0


                    ' Service items add to the ISSQN totals and all other items add to the ICMS
                    ' totals. Only these sums, not the header, feed the document's PIS/COFINS
                    ' totals.
                    If PisECOfinsDentroDoPrecoProduto Then

                        BaseIssqn_ValorTotalServicosTributadoPis += NFCeItem.Prod_Pis_Valor
                        BaseIssqn_ValorTotalServicosTributadoCofins += NFCeItem.Prod_Cofins_Valor


                    Else

                        BaseIcms_ValorTotalProdutosTributadoPis += NFCeItem.Prod_Pis_Valor
                        BaseIcms_ValorTotalProdutosTributadoCofins += NFCeItem.Prod_Cofins_Valor

                    End If


                    ' For lot-controlled products every lot row is listed. Two lots give "[Lote:A
                    ' - Quant. 2], [Lote:B - Quant. 1]", with the quantity formatted by the
                    ' current culture.
                    If modiPDV.RetornaZero(item_prod.Item("ControlarLote")) = 1 Then

                        SQL = "Select itl.Quantidade, "
                        SQL += " itl.Lote "
                        SQL += " From TAB_PreVendaItensLote itl "

                        SQL += " Where itl.CodPreVendaItens = " & item_prod.Item("CodPreVendaItens")

                        Dim strLote As String = String.Empty

                        Dim dtItensLote As DataTable = modiDB.GeraTabela(SQL, "dtItensLote")

                        If dtItensLote.Rows.Count > 0 Then

                            For Each row As DataRow In dtItensLote.Rows

                                If strLote <> "" Then
                                    strLote += ", "
                                End If
                                strLote += String.Format("[Lote:{0} - Quant. {1}]",
                                         row.Item("Lote"),
                                         row.Item("Quantidade"))
                            Next
                        End If

                        ' The lot text is added after the cleaning above, so its brackets and
                        ' other characters reach the document as they are.
                        If Not String.IsNullOrEmpty(strLote) Then

                            If Not String.IsNullOrEmpty(NFCeItem.Prod_InfoAdicionais) Then

                                NFCeItem.Prod_InfoAdicionais &= " "

                            End If

                            NFCeItem.Prod_InfoAdicionais &= "NR.LOTE/SERIE: " & strLote & " "

                        End If


                    End If


                    NFCe.ListaItens.Add(NFCeItem)

                Next


                ' The ICMS base, ICMS value, product total, freight, discount, surcharge and
                ' document value come from the stored header, not from the items. Only PIS and
                ' COFINS are summed from the items.
                NFCe.Icms_ValorTotalBaseCalculo = prod.Item("ValorBaseIcm")
                NFCe.Icms_ValorTotal = prod.Item("ValorICM") 'Soma dos ICMS das operações próprias e ST (para UF que possui a ST agregada)
                NFCe.Icms_ValorTotalDesonerado = 0
                NFCe.Icms_ValorTotalProdServicos = prod.Item("ValorTotalProdutos")

                NFCe.Icms_ValorTotalFrete = RetornaZero(prod.Item("ValorFrete"))
                NFCe.Icms_ValorTotalDesconto = prod.Item("DescontoValor")
                NFCe.Icms_ValorTotalOutro = RetornaZero(prod.Item("AcrescimoValor"))
                NFCe.Icms_ValorNF = prod.Item("ValorContabil")
                NFCe.Icms_ValorTotalPIS = BaseIcms_ValorTotalProdutosTributadoPis
                NFCe.Icms_ValorTotalCOFINS = BaseIcms_ValorTotalProdutosTributadoCofins


                ' The ISSQN totals block is filled only when the header has a service total or an
                ' ISS value. When the ISS value is zero, the base is cleared.
                If prod.Item("ValorTotalServicos") > 0 Or prod.Item("ValorISSQN") > 0 Then
                    NFCe.Issqn_ValorTotalServico = prod.Item("ValorTotalServicos")
                    NFCe.Issqn_ValorTotalBaseCalculo = NFCe.Issqn_ValorTotalServico
                    NFCe.Issqn_ValorTotal = prod.Item("ValorISSQN")

                    If NFCe.Issqn_ValorTotal = 0 Then NFCe.Issqn_ValorTotalBaseCalculo = 0

                    NFCe.Issqn_ValorTotalPIS = BaseIssqn_ValorTotalServicosTributadoPis
                    NFCe.Issqn_ValorTotalCOFINS = BaseIssqn_ValorTotalServicosTributadoCofins
                    NFCe.Issqn_DataServico = NFCe.Ide_DataHoraEmissao
                    NFCe.Issqn_ValorDeducao = 0
                    NFCe.Issqn_Outro = 0
                    NFCe.Issqn_ValorDescIncond = 0
                    NFCe.Issqn_ValorDescCond = 0
                    NFCe.Issqn_ValorTotalRetencao = 0
                    NFCe.Reten_ValorTotalRetencaoPrevidencia = 0
                    NFCe.Reten_ValorTotalBaseCalculoIRRF = 0
                    NFCe.Reten_ValorTotalRetidoCSLL = 0
                    NFCe.Reten_ValorTotalRetidoPIS = 0
                    NFCe.Reten_ValorTotalRetidoCONFIS = 0
                    NFCe.Issqn_CodRegimeEspTrib = 0

                End If


                For Each rowPg As DataRow In dtPagto.Rows


                    Dim NFCePagto As New NF_e.Entidade.NFeFormaPagamento


                    ' The stored payment code is read as text, and the branches below replace it
                    ' with the code the document uses.
                    Dim CodFormasPagamento As String = rowPg.Item("CodFormasPagamento")

                    ' The authorisation number is the transaction ID, or the NSU when the ID is
                    ' blank. The POS PIX branch and the card group both use it.
                    Dim numAutorizacao = ConversorHelper.String(rowPg.Item("IDTransacaoCartao"))
                    If String.IsNullOrWhiteSpace(numAutorizacao) Then

                        numAutorizacao = ConversorHelper.String(rowPg.Item("NSUCartao"))

                    End If

                    ' A card payment (3) becomes PIX when the TEF identification contains "PIX" or
                    ' the brand has "PIX" as a whole word. For example, "Cartao Pix" matches but
                    ' "PIXEL" does not. A dynamic PIX gets 17, a static one 20, and a card of type
                    ' 1 gets 4. Everything else stays 3.
                    If CodFormasPagamento = "3" Then

                        Dim Bandeira As Object = ConversorHelper.String(rowPg.Item("Bandeira"))

                        If ConversorHelper.Bool(rowPg.Item("UtilizaTEF")) Then


                            ' When TEF is used, the PIX txid comes from the transaction's
                            ' finalisation code.
                            If ConversorHelper.String(rowPg.Item("IdentificacaoTEF")).ToUpper.Contains("PIX") OrElse
                                Bandeira.ToUpper.EndsWith(" PIX") OrElse
                                Bandeira.ToUpper.StartsWith("PIX ") OrElse
                                Bandeira.ToUpper.Contains(" PIX ") OrElse
                                Bandeira.Equals("PIX", StringComparison.OrdinalIgnoreCase) Then

                                NFCePagto.PixDinamico = True
                                NFCePagto.TxidPIX = rowPg.Item("CodigoFinalizacaoTransacaoCartao")
                                CodFormasPagamento = "17"

                                'SIGNIFICA QUE É UM CARTÃO
                            Else
                                If RetornaZero(rowPg.Item("TipoCartao")) = "1" Then
                                    CodFormasPagamento = "4"
                                End If

                            End If

                        ElseIf ConversorHelper.Bool(rowPg.Item("TransacaoPOS1")) Then

                            ' A POS transaction counts as PIX only if an authorisation number
                            ' exists, and that number becomes the txid. Otherwise the payment
                            ' stays code 3.
                            If Not String.IsNullOrEmpty(numAutorizacao) AndAlso
                                (ConversorHelper.String(rowPg.Item("IdentificacaoTEF")).ToUpper.Contains("PIX") OrElse
                                Bandeira.ToUpper.EndsWith(" PIX") OrElse
                                Bandeira.ToUpper.StartsWith("PIX ") OrElse
                                Bandeira.ToUpper.Contains(" PIX ") OrElse
                                Bandeira.Equals("PIX", StringComparison.OrdinalIgnoreCase)) Then

                                NFCePagto.PixDinamico = True
                                NFCePagto.TxidPIX = numAutorizacao

                                CodFormasPagamento = "17"

                            End If

                            'CONF PADRÃO
                        ElseIf EnumHelper.RetornaEnum(Of Util.TipoIntegrador)(rowPg.Item("TipoIntegrador")) = Util.TipoIntegrador.Pix_Dinamico Then


                            NFCePagto.PixDinamico = True
                            NFCePagto.TxidPIX = modiPDV.RetornaBranco(rowPg.Item("IDTransacaoPix"))

                            CodFormasPagamento = "17"

                        ElseIf Bandeira.ToUpper.EndsWith(" PIX") OrElse
                            Bandeira.ToUpper.StartsWith("PIX ") OrElse
                            Bandeira.ToUpper.Contains(" PIX ") OrElse
                            Bandeira.Equals("PIX", StringComparison.OrdinalIgnoreCase) Then

                            NFCePagto.PixEstatico = True
                            NFCePagto.TxidPIX = modiPDV.RetornaBranco(rowPg.Item("IDTransacaoPix"))

                            CodFormasPagamento = "20"

                        Else

                            If RetornaZero(rowPg.Item("TipoCartao")) = "1" Then
                                CodFormasPagamento = "4"
                            End If

                        End If

                    ElseIf CodFormasPagamento = "4" Then
                        CodFormasPagamento = "5"
                    ElseIf CodFormasPagamento = "6" Or CodFormasPagamento = "7" Then
                        CodFormasPagamento = "21"
                    ElseIf CodFormasPagamento = "8" Then
                        CodFormasPagamento = "12"
                    End If

                    ' Card data is filled only for the final codes 3, 4 and 17. Static PIX (20)
                    ' and a stored 4 that became 5 get no card group.
                    If CodFormasPagamento = "3" OrElse
                        CodFormasPagamento = "4" OrElse
                        CodFormasPagamento = "17" Then

                        ' Integration type 1 is chosen when the stored finalisation code is
                        ' present, and 2 when it is blank.
                        If modiPDV.RetornaBranco(rowPg.Item("CodigoFinalizacaoTransacaoCartao")) <> String.Empty Then
                            NFCePagto.Card_TipoIntegracao = 1
                        Else
                            NFCePagto.Card_TipoIntegracao = 2
                        End If

                        NFCePagto.Card_Cnpj = modiPDV.RetornaBranco(rowPg.Item("CNPJCredenciadora"))


                        ' This Bandeira is a new variable in this block. Spaces are removed so
                        ' "American Express" matches "AMERICANEXPRESS". The first brand that
                        ' matches wins, and "99" is used when none does.
                        Dim Bandeira As String = modiPDV.RetornaBranco(rowPg.Item("Bandeira"))
                        Bandeira = Bandeira.ToUpper
                        Bandeira = Bandeira.Replace(" ", "")

                        If Bandeira.Contains("VISA") Then
                            NFCePagto.Card_Band = "01"
                        ElseIf Bandeira.Contains("MASTERCARD") Then
                            NFCePagto.Card_Band = "02"
                        ElseIf Bandeira.Contains("AMERICANEXPRESS") Then
                            NFCePagto.Card_Band = "03"
                        ElseIf Bandeira.Contains("SOROCRED") Then
                            NFCePagto.Card_Band = "04"
                        ElseIf Bandeira.Contains("DINERSCLUB") Then
                            NFCePagto.Card_Band = "05"
                        ElseIf Bandeira.Contains("ELO") Then
                            NFCePagto.Card_Band = "06"
                        ElseIf Bandeira.Contains("HIPERCARD") Then
                            NFCePagto.Card_Band = "07"
                        Else
                            NFCePagto.Card_Band = "99"
                        End If

                        NFCePagto.Card_NumAutorizacao = numAutorizacao
                    End If

                    NFCePagto.FormaPagamento = CodFormasPagamento
                    ' The stored "Data" column becomes the due date, and each row's value is
                    ' copied unchanged.
                    NFCePagto.DataVencimento = rowPg.Item("Data")
                    NFCePagto.Valor = rowPg.Item("Valor")
                    NFCe.ListaFormasPagamento.Add(NFCePagto)

                    ' This runs for every row and sets the indicator to 1, unless the sale has
                    ' cash and no card, which keeps the 0 set above.
                    If Cartao Or Not Dinheiro Then NFCe.Ide_IndicadorFormaPgto = 1

                Next


                ' A sale with no payment rows gets a single code "90" payment for the whole
                ' document value, so the list is never empty.
                If NFCe.ListaFormasPagamento.Count = 0 Then
                    Dim NFCePagto As New NF_e.Entidade.NFeFormaPagamento
                    NFCePagto.Valor = prod.Item("ValorContabil")
                    NFCePagto.FormaPagamento = "90"
                    NFCe.ListaFormasPagamento.Add(NFCePagto)
                End If


                ' Freight switches the document to delivery: transport mode 1, presence indicator
                ' 4 and the carrier name cut to 60. Without freight it uses mode 9 and presence 1.
                If NFCe.Icms_ValorTotalFrete > 0 Then
                    NFCe.Trans_ModoFrete = 1
                    NFCe.Ide_Presencial = 4 'NFCe emitida com finalidade de entrega a domicílio
                    NFCe.Trans_NomeRazaoSocial = Mid(prod.Item("DescricaoTransportadorNF"), 1, 60)
                Else

                    NFCe.Trans_ModoFrete = 9
                    NFCe.Ide_Presencial = 1
                End If


                '---------------------------------------------------------------------------------------------------------------------
                Dim ValorTotalTributosFederal = RetornaZero(dtItens.Compute("Sum(ValorTotalTributosFederal)", ""))
                ' Each sum over the item rows is passed through RetornaZero; Compute returns
                ' DBNull when there are no rows to sum.
                Dim ValorTotalTributosEstadual = RetornaZero(dtItens.Compute("Sum(ValorTotalTributosEstadual)", ""))
                Dim ValorTotalTributosMunicipal = RetornaZero(dtItens.Compute("Sum(ValorTotalTributosMunicipal)", ""))
                Dim TributosAproximados = "Vlr aprox. Tributos R$: "
                TributosAproximados += String.Format("{0} Federal",
                                  Format(ValorTotalTributosFederal, "0.00"))
                ' The separator depends on whether a municipal value follows. Federal 12.34, state
                ' 5 and municipal 3 give "12.34 Federal, 5.00 Estadual e 3.00 Municipal". Without
                ' the municipal value it gives "12.34 Federal e 5.00 Estadual". The decimal mark
                ' follows the current culture.
                If ValorTotalTributosEstadual > 0 Then
                    TributosAproximados += String.Format("{0} {1} Estadual",
                                     IIf(ValorTotalTributosMunicipal > 0, ",", " e"),
                                     Format(ValorTotalTributosEstadual, "0.00"))
                End If
                If ValorTotalTributosMunicipal > 0 Then
                    TributosAproximados += String.Format(" e {0} Municipal",
                                      Format(ValorTotalTributosMunicipal, "0.00"))
                End If
                TributosAproximados += " Fonte: IBPT" & vbCrLf
                '---------------------------------------------------------------------------------------------------------------------

                NFCe.Info_Complementares = $"{prod.Item("Observacoes")} {TributosAproximados}"

                ' The seller's name is added only when the pre-sale has a seller and the
                ' ImprimirVendedorDanfe setting in row 1 reads as 0.
                If RetornaZero(prod.Item("CodFuncionarios")) > 0 Then


                    If RetornaZero(PegaCampo("TAB_ConfiguradorGeral", "ImprimirVendedorDanfe", 1, "", "Cod")) = 0 Then
                        NFCe.Info_Complementares = $"{NFCe.Info_Complementares} {vbCrLf & "Vendedor: " & PegaCampo("TAB_Funcionarios", "Descricao", RetornaZero(prod.Item("CodFuncionarios")), "", "Cod") & vbCrLf}"

                    End If

                End If

                If Not String.IsNullOrEmpty(NFCe.Trans_NomeRazaoSocial) Then
                    NFCe.Info_Complementares += " Transportador: " & NFCe.Trans_NomeRazaoSocial
                End If

                ' Cleaning runs last, so the line breaks added for the tax and seller text end up
                ' as spaces, and "#", "&", "*" and quotes are removed from the observations.
                NFCe.Info_Complementares = TirarAcento(NFCe.Info_Complementares)
                NFCe.Info_Complementares = RetiraCaracteresEspeciais(NFCe.Info_Complementares, 0, "")
                NFCe.Info_Complementares = Trim(NFCe.Info_Complementares.Replace("#", "").Replace("&", "").Replace("*", "").Replace("'", "").Replace("""", "").Replace(vbLf, " ").Replace(vbCr, " ").Replace(vbCrLf, " "))

                ' Only a reprint gets the stored protocol and distribution XML, which lets it be
                ' printed without sending the document again.
                If Reemprimir Then

                    NFCe.Protocolo = prod.Item("NFeProtocoloEnvio")
                    NFCe.XmlDistribuicao = prod.Item("NFeXMLDistribuicao")

                End If


                ' On reprint, or for model 59, the stored NFeID becomes the access key. For other
                ' new documents it is left unset here.
                If Reemprimir Or NFCe.Ide_ModeloDocumento = "59" Then
                    NFCe.Ide_ChaveAcessoNFe = prod.Item("NFeID")
                End If

            Next

        End If

        ' An empty string is the only success value; every failure above returns its own "Erro:"
        ' text.
        Return ""

    End Function

#End Region


    ' This file calls the MOD_PDV helpers unqualified, as on a module; here they run on modiPDV.
    Private ReadOnly Property Configuracao As Entidades.Configuracoes
        Get
            Return modiPDV.Configuracao
        End Get
    End Property
    ''' <summary>
    ''' RetornaZero returns a Decimal, so comparisons such as RetornaZero(x) = "1" above are
    ''' numeric.
    ''' </summary>
    Private Function RetornaZero(ByVal Valor As Object) As Decimal
        Return modiPDV.RetornaZero(Valor)
    End Function
    Private Function RetornaBranco(ByVal Valor As Object) As String
        Return modiPDV.RetornaBranco(Valor)
    End Function
    Private Function SomenteNumeros(ByVal Str As String) As String
        Return modiPDV.SomenteNumeros(Str)
    End Function
    Private Function PegaCampo(ByVal Tabela As String, ByVal Campo As String, ByVal Chave As Integer, Optional SQL As String = "", Optional campoChave As String = "Cod") As String
        Return modiPDV.PegaCampo(Tabela, Campo, Chave, SQL, campoChave)
    End Function

End Class
