' Picks the CFOP column for a nature-of-operation record, decides whether customer and company
' share a state, spreads a note-level discount across product rows, and emails customers about
' issued or cancelled notes. RateiaDescontoNota works one row per call and keeps its running
' totals in ByRef variables, so callers must walk rows from index 0 upwards and reuse the same
' accumulators across calls. CalculaDiferencaDescontoNota does exactly that in its
' calculation-only mode to measure the rounding gap between the note discount and the sum of the
' two-decimal row shares. Both email functions load one row holding the sender settings. They send
' only when TipoAmbienteNFE is 1, the customer email is not blank, and all four sender settings
' are non-empty.
Imports Jalritor.Util.UI
Imports Jalritor.NF_e
Imports Jalritor.NF_e.Entidade
Imports Jalritor.NF_e.ImpressaoNFCe
Imports Evvavex.Util
Imports Evvavex.Serialization
Imports Jalritor.Util.Forms
Imports System.Xml
Imports Microsoft.Reporting.WebForms
Imports System.Text

Partial Public Class MOD_NFCe31

    'Função retorna o Codigo Fiscal da operação
    Public Function RetornaCodigoFiscal(CodNatureza As Integer, DentroUF As Boolean, SubstituicaoTributaria As Boolean, Servico As Boolean) As String

        ' TAB_NaturezaOperacao has six CFOP columns. Services ignore the tax-substitution flag and
        ' split only by same state or not, while goods split on both flags. For example, Servico
        ' False, DentroUF False and SubstituicaoTributaria True reads CFOPForaST from the row
        ' whose Cod equals CodNatureza.
        If Not Servico Then

            'Retorna o Código Fiscal da Natureza da Operação quando não for um serviço
            If DentroUF = True Then
                If SubstituicaoTributaria Then
                    Return modiPDV.RetornaBranco(modiPDV.PegaCampo("TAB_NaturezaOperacao", "CFOPDentroST", CodNatureza, "", "Cod"))
                Else
                    Return modiPDV.RetornaBranco(modiPDV.PegaCampo("TAB_NaturezaOperacao", "CFOPDentro", CodNatureza, "", "Cod"))
                End If
            Else
                If SubstituicaoTributaria Then
                    Return modiPDV.RetornaBranco(modiPDV.PegaCampo("TAB_NaturezaOperacao", "CFOPForaST", CodNatureza, "", "Cod"))
                Else
                    Return modiPDV.RetornaBranco(modiPDV.PegaCampo("TAB_NaturezaOperacao", "CFOPFora", CodNatureza, "", "Cod"))
                End If
            End If

        Else

            'Caso seja Servico, será usado outro CFOP
            If DentroUF = True Then
                Return modiPDV.RetornaBranco(modiPDV.PegaCampo("TAB_NaturezaOperacao", "CFOPDentroServicos", CodNatureza, "", "Cod"))
            Else
                Return modiPDV.RetornaBranco(modiPDV.PegaCampo("TAB_NaturezaOperacao", "CFOPForaServicos", CodNatureza, "", "Cod"))
            End If

        End If

    End Function

    ''' <summary>
    ''' Compares the customer's state text with the company's state text using exact string
    ''' equality, so any difference in spelling, case or spacing yields False.
    ''' </summary>
    Public Function RetornaDentroUF(codClientes As Integer, codEmpresas As Integer, Optional CodClientesInscricoes As Integer = 0) As Boolean

        ' A non-zero CodClientesInscricoes takes the state from that inscription's city instead of
        ' the customer's registered city. With the default of 0, the customer's own city is used.
        Dim Est_Cli As String = ""
        'Pega o estado do Cliente
        If CodClientesInscricoes <> 0 Then
            Est_Cli = modiPDV.PegaCampo("TAB_Cidades", "Estado", 0, "Select cid.Estado as Estado from TAB_Cidades cid Inner Join TAB_ClientesInscricoes cliIE on cliIE.CodCidades = cid.Cod Where cliIE.Cod = " & CodClientesInscricoes, "Cod")
        Else
            Est_Cli = modiPDV.PegaCampo("TAB_Cidades", "Estado", 0, "Select cid.Estado as Estado from  TAB_Cidades cid,  TAB_Clientes cli where cid.cod = cli.codcidades and cli.cod = " & codClientes, "Cod")
        End If

        'Pega Estado do Empresa
        Dim Est_Emp As String = modiPDV.PegaCampo("TAB_Cidades", "Estado", 0, "Select cid.Estado as Estado from  TAB_Cidades cid,  TAB_Empresas emp where cid.cod = emp.codcidades and emp.cod = " & codEmpresas, "Cod")

        'Verifica se ambos tem o mesmo estado
        If Est_Cli = Est_Emp Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' With no As clause, the function returns Object: the Integer 0 when ValorDesconto is 0,
    ''' otherwise a Decimal. Every row goes through RateiaDescontoNota with
    ''' CalcularDiferencaDesconto True, so no cent adjustments or closing-row correction are
    ''' applied. Example: a discount of 10 over three rows of Total 10 with no promotions and a base
    ''' of 30 gives 3.33 per row, 9.99 in all, and returns 0.01.
    ''' </summary>
    Public Function CalculaDiferencaDescontoNota(ByVal dtProdutos As DataTable,
                                                 ByVal ValorDesconto As Decimal,
                                                 ByVal ValorTotalProdutosSemPromocao As Decimal,
                                                 ByVal UltimoIndexProdutoSemPromocao As Integer,
                                                 ByVal NaoConcederDescontoGeralItensPromocao As Boolean
                                                 )
        If ValorDesconto = 0 Then Return 0

        Dim ValorDiferencaDesconto As Decimal = 0
        Dim ValorDiferencaDescontoProduto As Decimal = 0
        Dim TotalDescontoProduto_Aux As Decimal = 0

        'Rateia o Desconto Entre os Produtos
        For IndexProduto As Integer = 0 To dtProdutos.Rows.Count - 1
            Dim ValorDiferencaDesconto_Aux As Decimal = 0
            ' Argument order matters here. ValorDiferencaDesconto_Aux is a fresh zero on each
            ' pass, TotalDescontoProduto_Aux receives each row's share, and
            ' ValorDiferencaDescontoProduto collects the running total that is subtracted from
            ' ValorDesconto after the loop.
            RateiaDescontoNota(dtProdutos,
                              IndexProduto,
                              ValorDesconto,
                              ValorTotalProdutosSemPromocao,
                              UltimoIndexProdutoSemPromocao,
                              NaoConcederDescontoGeralItensPromocao,
                              True,
                              ValorDiferencaDesconto_Aux,
                              TotalDescontoProduto_Aux,
                              ValorDiferencaDescontoProduto)
        Next

        'Retorna a diferença entre o desconto da nota e o desconto rateado nos itens
        ValorDiferencaDesconto = ConversorHelper.Decimal(ValorDesconto - ValorDiferencaDescontoProduto)

        Return ValorDiferencaDesconto

    End Function

    ''' <summary>
    ''' Writes one row's share of ValorDesconto into DescontoProduto and adds it to
    ''' TotalDescontoProduto. The share is proportional to the row's Total minus its own unit and
    ''' promotion discounts, divided by ValorTotalProdutosSemPromocao minus those discounts summed
    ''' over every row. When ValorDesconto is 0, it returns without touching any ByRef value.
    ''' </summary>
    Public Sub RateiaDescontoNota(ByVal dtProdutos As DataTable,
                                  ByVal IndexLinha As Integer,
                                  ByVal ValorDesconto As Decimal,
                                  ByVal ValorTotalProdutosSemPromocao As Decimal,
                                  ByVal UltimoIndexProdutoSemPromocao As Integer,
                                  ByVal NaoConcederDescontoGeralItensPromocao As Boolean,
                                  ByVal CalcularDiferencaDesconto As Boolean,
                                  ByRef ValorDiferencaDesconto As Decimal,
                                  ByRef DescontoProduto As Decimal,
                                  ByRef TotalDescontoProduto As Decimal)
        If ValorDesconto = 0 Then Return

        ' dtRow is only the row being priced; the loop below always scans the whole table.
        Dim dtRow As DataRow = dtProdutos.Rows.Item(IndexLinha)
        Dim ValorTotalProdutosPromocionais As Decimal = 0

        Dim ValorDiferencaDesconto_Item As Decimal = 0

        ' For every row, this sums the promotion discount (unit promotion discount times
        ' Quantidade, plus Total times the promotion percentage over 100) and separately the plain
        ' unit discount times Quantidade. A row with Quantidade 2, unit promotion discount 1,
        ' Total 20 and 10 percent adds 2 + 2 = 4 to the promotion sum.
        For Each Row As DataRow In dtProdutos.Rows
            Dim ValorDescontoRegraPromocao
            ValorDescontoRegraPromocao = Row("ValorDescontoUnitarioRegraPromocao") * Row("Quantidade") + (Row("Total") * Row("PercentualDescontoRegraPromocao")) / 100
            ValorTotalProdutosPromocionais += ValorDescontoRegraPromocao

            ValorDiferencaDesconto_Item += Row("ValorDescontoUnitario") * Row("Quantidade")
        Next

        ' This reduces the ByVal base locally to the discountable amount. Because it depends on
        ' all rows, every call for the same table derives the same base. For example, a base of
        ' 100 with 4 of unit discounts and 6 of promotion discounts becomes 90.
        ValorTotalProdutosSemPromocao = ValorTotalProdutosSemPromocao - (ValorDiferencaDesconto_Item + ValorTotalProdutosPromocionais)

        DescontoProduto = 0
        ' When NaoConcederDescontoGeralItensPromocao is True, rows carrying a promotion rule get
        ' no share: DescontoProduto stays 0 and TotalDescontoProduto is unchanged. When the flag
        ' is False, every row is eligible.
        If NaoConcederDescontoGeralItensPromocao = False Or
            (NaoConcederDescontoGeralItensPromocao = True And modiPDV.RetornaZero(dtRow("CodRegrasPromocoes")) = 0) Then

            'Calcula o desconto do Produto
            Try
                Dim ValorPermitidoRegraPromocao As Decimal
                ValorPermitidoRegraPromocao = dtRow("ValorDescontoUnitarioRegraPromocao") * dtRow("Quantidade") + (dtRow("Total") * dtRow("PercentualDescontoRegraPromocao")) / 100
                Dim ValorMaximoDesconto As Decimal = dtRow("ValorDescontoUnitario") * dtRow("Quantidade")
                Dim ValorDesonto As Decimal = ValorMaximoDesconto + ValorPermitidoRegraPromocao
                ' The share is ValorDesconto × (row Total − row's own discounts) / base, rounded
                ' through the "0.00" format. Continuing the example, a discount of 9 on a row of
                ' Total 30 with 3 of its own discounts over a base of 90 gives 9 × 27 / 90 = 2.70.
                DescontoProduto = Format(ValorDesconto * ((dtRow("Total") - ValorDesonto) / ValorTotalProdutosSemPromocao), "0.00")

                ' In distributing mode (CalcularDiferencaDesconto False), each eligible row
                ' absorbs one cent of the gap passed in ValorDiferencaDesconto until less than
                ' 0.01 remains. With a gap of 0.02, the first two eligible rows each gain 0.01.
                If CalcularDiferencaDesconto = False Then

                    'Verifica se existe diferença do Desconto para o Item e adiciona ao Desconto do Item
                    If ValorDiferencaDesconto >= 0.01D Then
                        DescontoProduto += 0.01D
                        ValorDiferencaDesconto -= 0.01D
                    End If

                End If

                'Verifica se é o Útlimo Item ou o ultimo item não afixado a promoção para soma a diferença de desconto para o último item ou o último item sem promoção
                If IndexLinha = dtProdutos.Rows.Count - 1 Or IndexLinha = UltimoIndexProdutoSemPromocao Then

                    If CalcularDiferencaDesconto = False Then

                        'Verifica se o Total de Desconto dos Produtos já é maior do que zero
                        If TotalDescontoProduto = 0 Then

                            'Define que o Desconto do Último Produto é o Desconto passado
                            DescontoProduto = ValorDesconto

                        Else

                            'Define que o Desconto é o valor Total do Desconto - o total já descontado
                            DescontoProduto = ValorDesconto - (TotalDescontoProduto - DescontoProduto)

                        End If

                    End If

                    'Soma o Desconto do Item para o Total de Desconto da nota
                    TotalDescontoProduto += DescontoProduto

                Else
                    'Soma o Desconto do Item para o Total de Desconto da nota
                    TotalDescontoProduto += DescontoProduto
                End If

                'Verifica se o Desconto é menor que 0
                If modiPDV.RetornaZero(DescontoProduto) < 0 Then DescontoProduto = 0

                'Verifica se após somar o desconto o TotalDescontoProduto não ficou maior que o Desconto da Nota
                If TotalDescontoProduto > ValorDesconto Then
                    ' This cap keeps TotalDescontoProduto from exceeding ValorDesconto by moving
                    ' the excess off the current row's share.
                    DescontoProduto -= (TotalDescontoProduto - ValorDesconto)
                    TotalDescontoProduto = ValorDesconto
                End If

            Catch ex As Exception
                ' Any exception, such as a DBNull or non-numeric column, leaves this row with a
                ' zero share. TotalDescontoProduto keeps whatever was added before the failure.
                DescontoProduto = 0
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Envia email de cancelamento da nota fiscal - NFE e NFCE.
    ''' </summary>
    ''' <param name="codPrevenda">Código da pre-venda.</param>
    ''' <returns>Retorna se ocorreu erro.</returns>
    Public Function EnviarEmailCancelamentoNota(ByVal codPrevenda As Integer) As String
        ' Returns an empty string both when nothing is sent and on success. Only a
        ' RegraDeNegocioException raised inside the Try becomes "Erro: " text; other exceptions
        ' propagate to the caller.
        Dim sqlBuilder As New StringBuilder

        sqlBuilder.AppendLine(" SELECT pre.Data as DataEmissao, ")
        sqlBuilder.AppendLine("        isnull(pre.Modelo, '') as Modelo, ")
        sqlBuilder.AppendLine("        isnull(pre.NumeroCupom, '') as NumeroNota, ")
        sqlBuilder.AppendLine("        isnull(pre.NFeXmlCancelamento, '') as NFeXmlCancelamento, ")
        sqlBuilder.AppendLine("        isnull(pre.NFeID, '') as NFeID, ")
        sqlBuilder.AppendLine("        isnull(cli.Descricao, '') as Cliente, ")
        sqlBuilder.AppendLine("        isnull(cli.Email, '') as EmailCliente, ")
        sqlBuilder.AppendLine("        isnull(emp.RazaoSocial, '') as Empresa, ")
        sqlBuilder.AppendLine("        isnull(emp.TipoAmbienteNFE, 2) as TipoAmbienteNFE, ")

        sqlBuilder.AppendLine("        isnull(emp.EmailNFe, '') as EmailNFe,")
        sqlBuilder.AppendLine("        isnull(emp.UsuarioEmail, '') as UsuarioEmail,")
        sqlBuilder.AppendLine("        isnull(emp.SenhaEmail, '') as SenhaEmail,")
        sqlBuilder.AppendLine("        isnull(emp.SMTPEmail, '') as SMTPEmail,")
        sqlBuilder.AppendLine("        isnull(emp.ServidorRequerAutenticacaoEmail, 0) as ServidorRequerAutenticacaoEmail ")

        sqlBuilder.AppendLine(" FROM TAB_PreVenda pre ")
        sqlBuilder.AppendLine(" INNER JOIN TAB_Clientes cli ON cli.Cod = pre.CodClientes ")
        sqlBuilder.AppendLine(" INNER JOIN TAB_Empresas emp ON emp.Cod = pre.CodEmpresas ")
        sqlBuilder.AppendLine(" INNER JOIN TAB_Cidades cidEmp ON cidEmp.Cod = emp.CodCidades ")
        sqlBuilder.AppendLine(" WHERE pre.Cod = " & codPrevenda)

        Dim dt As DataTable = modiDB.GeraTabela(sqlBuilder.ToString, "tab")
        ' With all joins being inner, a pre-sale lacking its client, company or company city
        ' yields no row and ends silently.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return String.Empty

        Dim dtRow As DataRow = dt.Rows(0)

        ' The send requires TipoAmbienteNFE to be 1 (a null setting reads as 2 and is skipped) and
        ' a customer address that is not blank or whitespace.
        Dim Email As String = dtRow("EmailCliente")

        'Envia Email para Clientes Cadastrados
        If dtRow("TipoAmbienteNFE") <> 1 OrElse String.IsNullOrWhiteSpace(Email) Then Return String.Empty

        Try
            'Verifica se o Email da Empresa está configurado e caso esteja, envia para o Cliente
            If Not String.IsNullOrEmpty(dtRow("EmailNFe")) And
                Not String.IsNullOrEmpty(dtRow("UsuarioEmail")) AndAlso
                    Not String.IsNullOrEmpty(dtRow("SenhaEmail")) AndAlso
                        Not String.IsNullOrEmpty(dtRow("SMTPEmail")) Then

                ' The list may stay empty, in which case the notice is still sent without an XML
                ' attachment.
                Dim lstAnexo As New List(Of Email.AnexoEmail)

                ' Carrega XML
                Dim xmlCancelamento As XmlDocument = Nothing
                ' An empty NFeXmlCancelamento reads as '' and is not loaded, so no XML is attached.
                If Not String.IsNullOrEmpty(dtRow("NFeXmlCancelamento")) Then
                    xmlCancelamento = New XmlDocument
                    ' Malformed stored XML makes LoadXml throw XmlException, which is not the
                    ' exception type caught below.
                    xmlCancelamento.LoadXml(dtRow("NFeXmlCancelamento"))
                End If

                '' Anexando XML do Cancelamento
                If Not IsNothing(xmlCancelamento) Then

                    'Adiciona Código da Nota no Arquivo
                    Dim xmlNome As String = String.Format("{0}{1}.xml", dtRow("NFeID"), EnumHelper.RetornaDescricaoDoEnumerado(NF_e.Tipo_Prefixo_Arquivo_NFE.Cancelamento, True))

                    ' The attachment is named NFeID followed by the cancellation prefix
                    ' description, and its content is the document's outer XML encoded as UTF-8.
                    lstAnexo.Add(New Email.AnexoEmail(ConversorHelper.StringToByteArray(xmlCancelamento.OuterXml.ToString, Encoding.UTF8), xmlNome))

                End If

                Dim Assunto As String = "Aviso de Cancelamento de Nota Fiscal"
                ' Modelo "65" adds " de Consumidor" to the subject, and the final subject reads
                ' "<text>: <NumeroNota> - <Empresa>".
                If dtRow("Modelo") = "65" Then Assunto &= " de Consumidor"
                Assunto = String.Format("{0}: {1} - {2}", Assunto, dtRow("NumeroNota"), dtRow("Empresa"))

                Dim MensagemEmail As String = "Olá " & dtRow("Cliente")
                MensagemEmail &= "<br> Este é um aviso de CANCELAMENTO da nota fiscal"
                If dtRow("Modelo") = "65" Then MensagemEmail &= " de consumidor "
                MensagemEmail &= " emitida por "
                MensagemEmail += dtRow("Empresa")
                MensagemEmail += "<br> Dados da Nota Fiscal: "
                MensagemEmail += "<br> Nota Fiscal Número: " + dtRow("NumeroNota")
                MensagemEmail &= "<br> Data de Emissão: " & Format(dtRow("DataEmissao"), "dd/MM/yyyy")

                ' The sender, user, password and SMTP server come from the company row, and the
                ' authentication column is converted with ConversorHelper.Bool.
                Dim EmailAux As New Email.Email(dtRow("EmailNFe"), dtRow("UsuarioEmail"), dtRow("SenhaEmail"), dtRow("SMTPEmail"), Nothing, ConversorHelper.Bool(dtRow("ServidorRequerAutenticacaoEmail")), "", "")

                Dim DestinatarioEmail As New List(Of Email.DestinatarioEmail)
                DestinatarioEmail.Add(New Email.DestinatarioEmail(Email))

                EmailAux.EnviarEmail(Assunto, DestinatarioEmail, String.Empty, MensagemEmail, String.Empty, lstAnexo, False)

            End If

        Catch ex As Menssagens.RegraDeNegocioException
            Return "Erro: " & ex.Message
        End Try

        Return String.Empty

    End Function

    ''' <summary>
    ''' Sends the authorised XML and a PDF DANFE to the customer only when EnviarEmail is True,
    ''' TipoAmbienteNFE is 1 and the customer email is not blank. It returns an empty string when
    ''' skipped or sent, and otherwise the Mensagem text. SQL and Mensagem are not declared locally,
    ''' so this method overwrites shared values and reads Mensagem after the send attempt.
    ''' </summary>
    Public Function EnviarEmailNFCE(ByVal CodNotas As Integer, Optional ByVal EnviarEmail As Boolean = False) As String
        'Envia Email
        If EnviarEmail = False Then Return ""

        Dim eRetorno As String = String.Empty

        SQL = " Select nf.data as DataEmissao, "
        SQL &= " nf.NFEID, "
        SQL &= " nf.numeroCupom as NumeroNota, "
        SQL &= " cli.Descricao as Cliente, "
        SQL &= " isnull(cli.Email, '') AS EmailCliente, "
        SQL &= " emp.Descricao as Empresa, "
        SQL &= " emp.Cod as CodEmpresas, "
        SQL &= " isnull(emp.TipoAmbienteNFE,2) as TipoAmbienteNFE, "
        SQL &= " isnull(emp.EmailNFe,'') as EmailNFe,"
        SQL &= " isnull(emp.UsuarioEmail,'') as UsuarioEmail,"
        SQL &= " isnull(emp.SenhaEmail,'') as SenhaEmail,"
        SQL &= " isnull(emp.SMTPEmail,'') as SMTPEmail,"
        SQL &= " isnull(emp.ServidorRequerAutenticacaoEmail, 0) as ServidorRequerAutenticacaoEmail "
        SQL &= " From TAB_PreVenda nf "
        SQL &= " Inner Join TAB_Clientes cli on cli.cod = nf.codClientes "
        SQL &= " Inner Join TAB_Empresas emp on emp.cod = nf.codEmpresas "
        SQL &= " Inner Join TAB_NaturezaOperacao as op on op.Cod = nf.CodNaturezaOperacao "
        SQL &= " Where nf.cod = " & CodNotas

        Dim dt As DataTable = modiDB.GeraTabela(SQL, "tab")

        ' Reads row 0 directly, so the pre-sale must exist and must also match a nature of
        ' operation, because that join is inner too.
        If dt.Rows(0)("TipoAmbienteNFE") <> 1 Then Return ""

        'Pesquisa o E-mail Cadastrado em Cliente e adiciona como Destinatário
        Dim Email As String = ""
        Email = modiPDV.RetornaBranco(dt.Rows(0)("EmailCliente"))

        'Email do Consumidor
        If Not String.IsNullOrWhiteSpace(Email) Then

            Dim lstAnexo As New List(Of Email.AnexoEmail)

            'Gera o XML de Distribuicao e o PDF
            Dim DataEmis As String = dt(0)("DataEmissao")
            Dim NomeArq As String = dt(0)("NFEID")

            'Gera o Objeto com XML e PDF da nota
            Dim objNFCe As New Jalritor.NF_e.Entidade.NFe
            ' GerarNFCe fills objNFCe for this pre-sale, and the XmlDistribuicao and Situacao read
            ' below come from that filled object.
            GerarNFCe(objNFCe, CodNotas, True, False)

            '' Anexando XML
            Dim xmlAutorizado As New XmlDocument
            xmlAutorizado.LoadXml(objNFCe.XmlDistribuicao)

            '' Anexando XML Autorizado
            If Not IsNothing(xmlAutorizado) Then

                'Adiciona Código da Nota no Arquivo
                Dim xmlNome As String = String.Format("{0}{1}.xml", NomeArq, EnumHelper.RetornaDescricaoDoEnumerado(NF_e.Tipo_Prefixo_Arquivo_NFE.Autorizado, True))

                ' The attachment is named NFEID followed by the authorised prefix description,
                ' with UTF-8 content.
                lstAnexo.Add(New Email.AnexoEmail(ConversorHelper.StringToByteArray(xmlAutorizado.OuterXml.ToString, Encoding.UTF8), xmlNome))

            End If

            '' Anexando Danfe
            Dim danfeNFE As New ImpressaoPDF

            Dim isCancelado As Boolean = False

            ' When objNFCe.Situacao equals the id of the Cancelada enum value, the DANFE is
            ' printed with isCancelado True.
            If objNFCe.Situacao = ConversorHelper.Int(EnumHelper.RetornaIdDoEnumerado(NF_e.Tipo_Situacao_NFE.Cancelada)) Then
                isCancelado = True
            End If

            Dim rvDanfe As ReportViewer = danfeNFE.Imprimir(objNFCe, isCancelado, False, Nothing)

            If Not IsNothing(rvDanfe) Then
                ' The PDF is attached only when Imprimir returns a viewer, under the name "Danfe_"
                ' plus NFEID plus ".pdf".
                lstAnexo.Add(New Email.AnexoEmail(rvDanfe, String.Format("Danfe_{0}.pdf", NomeArq)))
            End If

            'Pega o Período do Dia
            Dim Periodo As String
            Periodo = "<B>Boa Noite</B> "
            ' The greeting depends on the current hour: 5 to 11 gives Bom dia, and 12 to 17 gives
            ' Boa Tarde. Any other hour, including 0 to 4 (so 04:30 counts), keeps Boa Noite.
            If CInt(Format(Now, "HH")) > 4 And CInt(Format(Now, "HH")) < 12 Then
                Periodo = "<B>Bom dia</B> "
            End If
            If CInt(Format(Now, "HH")) >= 12 And CInt(Format(Now, "HH")) < 18 Then
                Periodo = "<B>Boa Tarde</B> "
            End If

            Dim Msg As String = "" 'Mensagem do Email

            Msg = Periodo
            Msg &= "<br> "
            Msg &= "<br> Você está recebendo os arquivos sobre a nota fiscal de consumidor emitida por "
            Msg += "<B>" & dt(0)("Empresa") & "</B>"
            Msg += "<br> Nota Fiscal Número: <B>" & dt(0)("NumeroNota") & "</B> "
            Msg &= "<br> Data de Emissão: <B>" & Format(dt(0)("DataEmissao"), "dd/MM/yyyy") & "</B>"
            Msg &= "<br> "
            Msg &= "<br> Arquivos:"
            Msg &= "<br><B> -Danfe (PDF)</B>"
            Msg &= "<br><B> -Arquivo de Distribuição (XML)</B>"

            Dim EmailEnviado As Boolean = False

            Try
                'Verifica se o Email da Empresa está configurado e caso esteja, envia para o Cliente
                If Not String.IsNullOrEmpty(dt.Rows(0)("EmailNFe")) And
                    Not String.IsNullOrEmpty(dt.Rows(0)("UsuarioEmail")) AndAlso
                        Not String.IsNullOrEmpty(dt.Rows(0)("SenhaEmail")) AndAlso
                            Not String.IsNullOrEmpty(dt.Rows(0)("SMTPEmail")) Then

                    Dim EmailAux As New Email.Email(dt.Rows(0)("EmailNFe"), dt.Rows(0)("UsuarioEmail"), dt.Rows(0)("SenhaEmail"), dt.Rows(0)("SMTPEmail"), Nothing, ConversorHelper.Bool(dt.Rows(0)("ServidorRequerAutenticacaoEmail")), "", "")
                    Dim DestinatarioEmail As New List(Of Email.DestinatarioEmail)

                    DestinatarioEmail.Add(New Email.DestinatarioEmail(Email))

                    Dim AssuntoAux As String = "Aviso de Emissão de Nota Fiscal de Consumidor"

                    'Envia o Email
                    EmailAux.EnviarEmail(AssuntoAux, DestinatarioEmail, String.Empty, Msg, String.Empty, lstAnexo, False)
                    ' This flag is set only when all four sender settings are present and
                    ' EnviarEmail returned without throwing. It is what allows the EmailEnviado
                    ' update below.
                    EmailEnviado = True

                End If

            Catch ex As Menssagens.RegraDeNegocioException
                ' The error is stored in Mensagem rather than returned here, so the VerificaErro
                ' check below decides what the caller receives.
                Mensagem = "Erro: " & ex.Message
            End Try

            ' The row is marked EmailEnviado = 1 when Mensagem checks clean and the mail was
            ' actually sent.
            If String.IsNullOrEmpty(modiPDV.VerificaErro(Mensagem)) Then
                'Marca que o Email foi enviado
                If EmailEnviado Then modiDB.ExecutaSQLDBLocal("Update TAB_PreVenda Set EmailEnviado = 1 where cod = " & CodNotas)
            Else
                'Caso tenha acontecido algum problema ao enviar o Email informa o usuário 
                eRetorno = Mensagem
            End If

        End If

        Return eRetorno

    End Function

End Class
