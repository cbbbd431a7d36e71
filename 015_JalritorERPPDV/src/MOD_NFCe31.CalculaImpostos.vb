#Region "Imports"

Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports Evvavex.Serialization
Imports Evvavex.Util
Imports ICSharpCode.SharpZipLib.Zip
Imports Microsoft.Reporting.WebForms
Imports Jalritor.ERP.TEF
Imports Jalritor.NF_e.Shared
Imports Jalritor.PAF
Imports Jalritor.Util
Imports Jalritor.Util.UI
Imports Jalritor.NF_e
Imports System.Xml.Serialization
Imports Jalritor.NF_e.Schema._3._10

#End Region

Partial Public Class MOD_NFCe31

    ''' <summary>
    ''' Works out and saves the taxes for every item of one pre-sale, then saves the sale
    ''' totals. Returns "" on success. On failure it returns a text starting with "Erro: " and
    ''' stops at that item. Items handled before it have already been written, because each item
    ''' is saved as soon as it is computed.
    ''' </summary>
    Public Function CalculaImpostos(ByVal CodPreVenda As Integer, ByVal CodNatureza As Integer, ByVal CodEmpresa As Integer, ByVal CodCliente As Integer, Optional ByVal ValorDesconto As Decimal = 0, Optional ByVal ValorAcrescimo As Decimal = 0, Optional ByVal ValorFrete As Decimal = 0) As String
        ' Working variables for one item's tax figures. Those that hold a result for the saved row
        ' are set back to zero at the top of each pass of the item loop. CST, CSOSN, CFOP,
        ' AliquotaICM and PercentualReducaoBaseICM are not reset there. Each is assigned for every
        ' item before it is read, either from the matched rule or from the product.
        Dim PercentualAliquotaICM As Decimal
        Dim AliquotaICM As Decimal
        Dim ValorBase As Decimal
        Dim ValorICM As Decimal = 0
        Dim ValorIsentoICM As Decimal = 0
        Dim ValorOutrasICM As Decimal = 0
        Dim PercentualReducaoBaseICM As Decimal
        Dim PercentualSubstituicoaoTribICM As Decimal
        Dim PercentualAcomplementoICM As Decimal
        Dim BaseCalculoSubstTrib As Decimal
        Dim ValorICMST As Decimal
        Dim PercentualICMST As Decimal
        Dim PercentualBaseCalculoST As Decimal
        Dim ValorICMSacomplemento As Decimal
        Dim ValorBaseArt4 As Decimal
        Dim ValorICMArt4 As Decimal
        Dim ValorJusticaIsentoArt4 As Decimal
        Dim CodJusticaIsentoArt4 As String
        Dim PercentualAliquotaICMArt4 As Decimal
        ' CST and CSOSN start from the matched ICMS rule. With no rule they come from the product,
        ' and the nature's codes may replace them. The CST is then chosen again for 00/20 and
        ' 10/70 from the base percentage and saved after the origin digit in the ST field.
        Dim CST As String
        Dim CSOSN As String
        ' CFOP is first picked by the Familia test. It may then switch to the ST variant for CST
        ' 60 or CSOSN 500, and a rule's CFOPDestino finally replaces it. If it ends up empty, the
        ' call stops with an error before the item is saved.
        Dim CFOP As String
        Dim CodRegraICMS As Integer
        Dim PercentualAliquotaPIS As Decimal
        Dim ValorBasePIS As Decimal
        Dim ValorPIS As Decimal
        Dim CodJusticaIsentoPIS As String
        Dim ValorJusticaIsentoPIS As Decimal
        Dim ValorOutrasPIS As Decimal
        Dim PercentualAliquotaCOFINS As Decimal
        Dim ValorBaseCOFINS As Decimal
        Dim ValorCOFINS As Decimal
        Dim CodJusticaIsentoCOFINS As String
        Dim ValorJusticaIsentoCOFINS As Decimal
        Dim ValorOutrasCOFINS As Decimal
        Dim CodPautaIPI As String
        Dim CodPautaPIS As String
        Dim CodPautaCOFINS As String
        Dim ValorTotalItens As Decimal
        Dim ValorISSQN As Decimal = 0
        ' AliquotaISSQN is zeroed for each item alongside ValorISSQN. The rate actually saved is
        ' the item row's AliqISSQN, taken after the fallback to the company rate.
        Dim AliquotaISSQN As Decimal
        ' CalcularISSQN is set from the Familia "09" test for each item. It picks the CFOP lookup
        ' and the ICMS branch, and decides whether the gross total counts as service or
        ' merchandise.
        Dim CalcularISSQN As Boolean

        Dim ValorBasePISST As Decimal
        Dim PercentualAliquotaPISST As Decimal
        Dim ValorPISST As Decimal
        Dim ValorBaseCOFINSST As Decimal
        Dim PercentualAliquotaCOFINSST As Decimal
        Dim ValorCOFINSST As Decimal

        Dim BaseCalculoFCPST As Decimal
        Dim ValorFCPST As Decimal
        Dim PercentualFCPST As Decimal

        ' ValorAcrescimoItem and ValorFreteItem hold this item's rounded share of the sale-level
        ' surcharge and freight. Both are saved on the item, and the surcharge share also enters
        ' the taxable value ValorTotal.
        Dim ValorAcrescimoItem As Decimal
        ' ValorAcrescimoUnitario is the unrounded surcharge per unit: the item's share divided by
        ' Quantidade. Example: a 10.00 surcharge, an item of 50.00 out of 100.00 and 4 units give
        ' 1.25.
        Dim ValorAcrescimoUnitario As Decimal
        Dim ValorFreteItem As Decimal
        ' ValorDiferencaDescontoPorcentagem ends up as the item's whole discount. It is cleared
        ' for each item, passed to RateiaDescontoNota, then receives the promotion and item
        ' discounts. It is subtracted in ValorTotal and saved as the item's DescontoValor.
        Dim ValorDiferencaDescontoPorcentagem As Decimal
        Dim ValorDiferencaDescontoItem As Decimal

        Dim ValorAcumuladoDescontoPorUnitario As Decimal
        Dim ValorAcumuladoDescontoPorPorcentagem As Decimal
        ' ValorAcumuladoAcrescimo and ValorAcumuladoFrete are declared once per call and only grow
        ' inside the loop. Each holds the shares already given to the rows before the last, so the
        ' last row can take exactly what remains.
        Dim ValorAcumuladoAcrescimo As Decimal
        Dim ValorAcumuladoFrete As Decimal

        ' Effective ICMS values are computed only for CST 60 or CSOSN 500 items. Every other item
        ' keeps the zero set at the top of the loop and saves 0.
        Dim PercentualAliquotaICMEfetivo As Decimal
        Dim ValorBaseICMEfetivo As Decimal
        Dim ValorICMEfetivo As Decimal

        Dim CSTPis As String
        Dim AliquotaIPI As Decimal

        Dim BaseCalculoDIFAL As Decimal
        Dim ValorICMSInterestadualDestinatario As Decimal
        Dim ValorICMSInterestadualRemetente As Decimal
        Dim PercentualFCPUFDestino As Decimal
        Dim ValorFCPUFDestino As Decimal

        ' Tax-transparency figures. The federal percentage is chosen per item from the origin. The
        ' state and municipal amounts are worked out directly from the product rates, at the point
        ' where they are added to the field list.
        Dim PercentualValorTotalTributosFederal As Decimal
        Dim ValorTotalTributosFederal As Decimal
        Dim PercentualValorTotalTributosEstadual As Decimal
        Dim ValorTotalTributosEstadual As Decimal
        Dim PercentualValorTotalTributosMunicipal As Decimal
        Dim ValorTotalTributosMunicipal As Decimal

        'Block Regime Venda
        Dim Regime As Integer
        Dim TemRegime As Boolean
        Dim CodRegime As Integer
        Dim CodRegimeItem As Integer
        Dim CodClienteCSTCST As String
        Dim CodClienteCSTCSOSN As String
        Dim CodClienteCSTIPI As String
        Dim CodClienteCSTPIS As String
        Dim CodClienteCSTCOFINS As String
        Dim CodClienteNCM As String
        Dim CEST As String
        Dim CodClienteCEST As String
        Dim IcmsSt As Boolean
        Dim AliquotaInterna As Decimal

        ' Gross item totals, split by the Familia test and summed across items. They feed the
        ' sale's ValorTotalProdutos and ValorTotalServicos fields. Discounts and surcharges are
        ' kept apart in their own totals.
        Dim ValorTotalMercadorias As Decimal
        Dim ValorTotalServicos As Decimal

        ' Holds the single company row. Besides the values read just below, its AliquotaInterna
        ' column is read again inside the loop as the fallback effective ICMS rate.
        Dim dtCalculaImpostos As New DataTable
#Region "SELECT NA TABELA DE CLIENTES E NATUREZAS PARA PEGAR O REGIME"

        ' Company settings for the run. ISNULL replaces missing values with 0 or an empty string,
        ' so the reads that follow never see DBNull. CodEmpresa is an Integer, so concatenating it
        ' yields digits only.
        SQL = "Select isnull(emp.ISSQN,0) as ISSQN,"
        SQL += " isnull(emp.CRT,0) as CRT,"

        SQL += " isnull(emp.ListServLC116,'') as ListServLC116,"
        SQL += " isnull(emp.OptanteROTST,0) as OptanteROTST,"
        SQL += " isnull(cid.Estado,'') as Estado, "
        SQL += " isnull(emp.AliquotaInterna,0) as AliquotaInterna "
        SQL += " From TAB_Empresas emp "
        SQL += " Inner Join TAB_Cidades cid on cid.Cod = emp.CodCidades "
        SQL += " Where emp.cod =" & CodEmpresa
        dtCalculaImpostos = modiDB.GeraTabela(SQL, "tab")
        ' Precondition: the company exists and its city row exists, because the inner join
        ' drops companies without one. Otherwise Rows(0) throws here, outside any Try.
        Dim EstadoEmpresa As String = dtCalculaImpostos.Rows(0)("Estado")
        Dim ISSQN As Decimal = dtCalculaImpostos.Rows(0)("ISSQN")
        Dim OptanteROTST As Boolean = ConversorHelper.Bool(dtCalculaImpostos.Rows(0)("OptanteROTST"))
        ' Starts False so that a CRT of 0, which ISNULL yields for a company without one, takes
        ' the normal-regime path. So does any CRT other than 1 or 4. On that path a CST is
        ' mandatory for merchandise items.
        Dim EmpresaOptanteSimplesNacional = False

        ' For this method, CRT 1 or 4 marks the company as Simples Nacional.
        If dtCalculaImpostos.Rows(0)("CRT") = 1 OrElse dtCalculaImpostos.Rows(0)("CRT") = 4 Then EmpresaOptanteSimplesNacional = True

        ' The nature's CST and CSOSN overrides. A nature code with no row leaves the table empty.
        ' The Rows(0) read below then throws outside any Try, so the caller gets an exception
        ' instead of an "Erro: " text.
        SQL = "Select isnull(CSTDentro,'') as CSTDentro, isnull(CSOSNDentro,'') as CSOSNDentro from TAB_NaturezaOperacao where cod = " & CodNatureza
        Dim dtNatureza As DataTable = modiDB.GeraTabela(SQL, "tab")

        ' This is always True here. CSTDentro and CSOSNDentro are the only nature columns the
        ' query selects and the only ones read.
        Dim OperacaoDentroEstado As Boolean = True
        ' CSTCli and CSOSNcli matter only for an item that no ICMS rule matches. CSTCli also
        ' decides, for CST 90, whether any ICMS is computed at all.
        Dim CSTCli As String
        Dim CSOSNcli As String
        If OperacaoDentroEstado Then
            CSTCli = dtNatureza.Rows(0)("CSTDentro")
            CSOSNcli = dtNatureza.Rows(0)("CSOSNDentro")
        Else
            CSTCli = dtNatureza.Rows(0)("CSTFora")
            CSOSNcli = dtNatureza.Rows(0)("CSOSNFora")
        End If

        ' Client attributes used for ICMS rule matching. TipoPessoa and ContribuinteICMS go
        ' through ConversorHelper.Bool to pick a query branch. CodClientesAtividadeFiscal and
        ' OptantePeloSimples are written directly into the rule query and the DataTable filters.
        SQL = " Select isnull(TipoPessoa,0) as TipoPessoa, "
        SQL += " isnull(cli.CodClientesAtividadeFiscal,0) as CodClientesAtividadeFiscal, "
        SQL += " isnull(OptantePeloSimples,0) as OptantePeloSimples, "
        SQL += " isnull(ContribuinteICMS,0) as ContribuinteICMS "
        SQL += " From TAB_Clientes cli "
        SQL += " Where cli.Cod = " & CodCliente

        ' Rows(0) of this table is read inside the item loop. A missing client throws there
        ' and ends with the "Ao Calcular ICM" error.
        Dim dtCliente As DataTable = modiDB.GeraTabela(SQL, "tab")

        Dim CalcularDesonerados As Boolean = False
        Dim ValorTotalBaseICMSazul As Decimal = 0
#End Region

        ' The sale's ICMS total. It is built after the loop from the saved items, one addition per
        ' rate group, not from the per-item variables.
        Dim ValorTotalICM As Decimal = 0

        Dim CodigoRegraICM As String = ""
        Dim CodigoRegraCSTCSOSNCliente As String = ""

        Dim CFOPDestino As String = String.Empty
        Dim CodigoBeneficioFiscalReducaoBaseCalculo As String = String.Empty
        Dim PercentualCreditoPresumido As Decimal = Nothing
        Dim CodigoCreditoPresumido As String = String.Empty

        ' Parallel field and value lists for GravaDados: the value at index i belongs to the
        ' column at index i. They serve each item first and then, after being cleared, the sale
        ' totals.
        Dim arFields As New ArrayList
        Dim arValues As New ArrayList

        ' Candidate ICMS rules for the current item, replaced by a new query for every item.
        ' CodRegraICMSNCMSCEST holds the chosen rule's Cod, or 0 when none survives, and 0
        ' triggers the product fallback.
        Dim dtTabISSQN As New DataTable
        Dim CodRegraICMSNCMSCEST As Integer = 0
        ' ValorISSQNTotal is summed from the saved items after the loop. ValorTotalProdutos also
        ' feeds ValorContabil at the end.
        Dim ValorISSQNTotal As Decimal = 0
        Dim ValorTotalProdutos As Decimal = 0

        ' The pre-sale's items with their product tax data. The inner join leaves out any item
        ' whose product row is missing, so that item is neither taxed nor part of
        ' ValorTotalProdutos. The origin comes from this company's TAB_ProdutosOrigemEmpresa row
        ' when one exists, else from the product.
        SQL = " Select it.Cod as Cod, "
        SQL += " prod.Cod as CodProdutos, "
        SQL += " isnull(prod.AliquotaFederalImportacao, 0) as AliquotaFederalImportacao, "
        SQL += " isnull(prod.AliquotaFederal, 0) as AliquotaFederal, "
        SQL += " isnull(prod.AliquotaEstadual, 0) as AliquotaEstadual, "
        SQL += " isnull(prod.AliquotaMunicipal, 0) as AliquotaMunicipal, "
        SQL += " isnull(prod.NCM,'') as NCM, "
        SQL += " isnull(prod.CEST,'') as CEST, "
        SQL += " Isnull((select Origem From TAB_ProdutosOrigemEmpresa p Where p.CodProdutos = prod.Cod And p.CodEmpresas = " & CodEmpresa & "), isnull(prod.Origem,0)) as Origem, "
        SQL += " isnull(prod.CST,'') as CST, "
        SQL += " isnull(prod.CSOSN,'') as CSOSN, "
        ' BaseICM and AliquotaICM come back without ISNULL. When an item falls back to the product
        ' values, a null in either makes the Decimal assignment throw, and the call ends with the
        ' "Ao Calcular ICM" message.
        SQL += " prod.BaseICM, "
        SQL += " prod.AliquotaICM, "
        SQL += " isnull(it.AliqISSQN,0) as AliqISSQN, "
        SQL += " prod.CalcularISSQN, "
        SQL += " isnull(prod.Familia,'') as Familia, "
        SQL += " isnull(prod.CodProdutosCategoriaFiscal,0) as CodProdutosCategoriaFiscal, "
        ' Quantidade multiplies the promotion and item unit discounts, and it divides the per-unit
        ' surcharge.
        SQL += " it.Quantidade, "
        SQL += " it.Preco, "
        ' Total is the gross line value. ISNULL turns a missing total into 0, so the Sum(Total)
        ' computations always add numbers.
        SQL += " isnull(it.Total,0) as Total,  "
        SQL += " isnull(it.DescontoValor,0) as DescontoValor, "
        SQL += " isnull(it.AcrescimoValor,0) as AcrescimoValor, "
        SQL += " isnull(it.PercentualDesconto, 0) as PercentualDesconto, "
        SQL += " isnull(it.ValorDescontoUnitario, 0) as ValorDescontoUnitario, "
        ' CodRegrasPromocoes 0 marks an item outside any promotion. This is the filter that
        ' decides which items share the general discount when the configuration restricts it.
        SQL += " isnull(it.CodRegrasPromocoes, 0) as CodRegrasPromocoes, "
        SQL += " isnull(it.PercentualDescontoRegraPromocao, 0) as PercentualDescontoRegraPromocao, "
        SQL += " isnull(it.ValorDescontoUnitarioRegraPromocao, 0) as ValorDescontoUnitarioRegraPromocao "
        SQL += " From TAB_PreVendaItens it "
        SQL += " INNER JOIN TAB_Produtos prod on prod.cod = it.codProdutos "
        SQL += " where it.CodPreVenda = " & CodPreVenda
        Dim dt As New DataTable
        dt = modiDB.GeraTabela(SQL, "prod")
        ' With no items the loop is skipped, but the sale is still updated. Every summed total is
        ' 0, DescontoValorGeral keeps ValorDesconto, and ValorContabil equals ValorFrete.
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                ' The total of all items, services included. It is the denominator for the
                ' surcharge and freight shares.
                ValorTotalProdutos = dt.Compute("Sum(Total)", "")

                ' Read once per call with key "1", so the same choice applies to every item of the
                ' sale.
                Dim NaoConcederDescontoGeralItensPromocao As Boolean = ConversorHelper.Bool(modiPDV.PegaCampo("TAB_ConfiguradorGeral", "NaoConcederDescontoGeralItensPromocao", "1", "", "Cod"))
                Dim UltimoItemPromocao As Integer = -1
                ' ValorTotalItensPromocao is the base the general discount is spread over. With
                ' the setting on it is the total of items without a promotion rule; otherwise it
                ' is the total of all items.
                Dim ValorTotalItensPromocao As Decimal
                ' With this setting on, the general discount is spread only over items with no
                ' promotion rule. UltimoItemPromocao then holds the row index of the last such
                ' item, which takes the rounding remainder. It stays -1 when every item is in
                ' a promotion.
                If NaoConcederDescontoGeralItensPromocao Then
                    'PEGA VALOR TOTAL DOS ITENS QUE ELEGIVEIS PARA DESCONTO GERAL------------------------------
                    ValorTotalItensPromocao = modiPDV.RetornaZero(dt.Compute("Sum(Total)", "CodRegrasPromocoes = 0"))

                    Dim dr() = dt.Select("CodRegrasPromocoes = 0")
                    ' IndexOf turns the last selected row back into its position in dt, which is
                    ' the same index the loop variable rw takes. Example: if only rows 1 and 3
                    ' have no promotion, UltimoItemPromocao is 3.
                    If dr.Count > 0 Then UltimoItemPromocao = dt.Rows.IndexOf(dr(dr.Count - 1))
                Else
                    ValorTotalItensPromocao = ValorTotalProdutos
                End If
                ' The general-discount rounding difference is worked out once, before the
                ' loop, and then handed to every row.
                Dim ValorDiferencaDescontoUnitario As Decimal = CalculaDiferencaDescontoNota(dt, ValorDesconto, ValorTotalItensPromocao, UltimoItemPromocao, NaoConcederDescontoGeralItensPromocao)
                ' Items are handled in dt's order. The surcharge and freight remainders land on
                ' the last row of dt, whether or not it is a service item.
                For rw As Integer = 0 To dt.Rows.Count - 1
                    ' This Try covers one item. The surcharge and freight blocks inside it handle
                    ' their own errors. Any other failure here, such as a null column read without
                    ' ISNULL, stops the whole call and returns the "Ao Calcular ICM" text.
                    Try
                        ' The field and value lists are reused for every row. They are cleared
                        ' so that each GravaDados call writes only this row's values.
                        arFields.Clear()
                        arValues.Clear()
                        ' ICMS amounts restart at 0, so a CST branch that sets only some of them
                        ' still saves 0 for the rest. For example, the CST 10 branch never touches
                        ' ValorOutrasICM.
                        ValorBase = 0
                        PercentualAliquotaICM = 0
                        ValorICM = 0
                        ValorIsentoICM = 0
                        ValorOutrasICM = 0
                        PercentualSubstituicoaoTribICM = 0
                        PercentualAcomplementoICM = 0
                        BaseCalculoSubstTrib = 0
                        ValorICMST = 0
                        PercentualICMST = 0
                        PercentualBaseCalculoST = 0
                        ValorFCPST = 0

                        PercentualAliquotaPIS = 0
                        ValorBasePIS = 0
                        ValorPIS = 0
                        CodJusticaIsentoPIS = 0
                        ValorJusticaIsentoPIS = 0
                        ValorOutrasPIS = 0
                        PercentualAliquotaCOFINS = 0
                        ValorBaseCOFINS = 0
                        ValorCOFINS = 0
                        CodJusticaIsentoCOFINS = 0
                        ValorJusticaIsentoCOFINS = 0
                        ValorOutrasCOFINS = 0
                        CodPautaIPI = 0
                        CodPautaPIS = 0
                        CodPautaCOFINS = 0
                        PercentualAcomplementoICM = 0
                        ValorICMSacomplemento = 0

                        PercentualAliquotaICMArt4 = 0
                        CodJusticaIsentoArt4 = 0
                        ValorJusticaIsentoArt4 = 0

                        ValorBasePISST = 0
                        PercentualAliquotaPISST = 0
                        ValorPISST = 0
                        ValorBaseCOFINSST = 0
                        PercentualAliquotaCOFINSST = 0
                        ValorCOFINSST = 0

                        ValorDiferencaDescontoPorcentagem = 0

                        PercentualAliquotaICMEfetivo = 0
                        ValorBaseICMEfetivo = 0
                        ValorICMEfetivo = 0

                        CSTPis = 0
                        AliquotaIPI = 0

                        BaseCalculoFCPST = 0
                        PercentualFCPST = 0

                        BaseCalculoDIFAL = 0
                        ValorICMSInterestadualDestinatario = 0
                        ValorICMSInterestadualRemetente = 0
                        PercentualFCPUFDestino = 0
                        ValorFCPUFDestino = 0

                        PercentualValorTotalTributosEstadual = 0
                        ValorTotalTributosEstadual = 0
                        PercentualValorTotalTributosMunicipal = 0
                        ValorTotalTributosMunicipal = 0

                        ' Rule outputs are cleared for each item. Otherwise an item that matches
                        ' no rule would save the previous item's CFOPDestino, benefit code and
                        ' presumed-credit data, and that CFOPDestino would override its CFOP too.
                        CFOPDestino = String.Empty
                        CodigoBeneficioFiscalReducaoBaseCalculo = String.Empty
                        PercentualCreditoPresumido = 0
                        CodigoCreditoPresumido = String.Empty

                        ' Family "09" marks a service item. It changes the CFOP lookup and
                        ' skips ICMS further down.
                        If dt.Rows(rw)("Familia") = "09" Then
                            CalcularISSQN = True
                        Else
                            ' Any Familia other than "09", including the blank that ISNULL gives,
                            ' counts as merchandise.
                            CalcularISSQN = False
                        End If

                        If CalcularISSQN Then
                            ' The two calls differ only in the fourth argument. The third argument
                            ' is passed True later, for CST 60 or CSOSN 500, when no rule sets a
                            ' CFOPDestino.
                            CFOP = RetornaCodigoFiscal(CodNatureza, OperacaoDentroEstado, False, True)
                        Else
                            CFOP = RetornaCodigoFiscal(CodNatureza, OperacaoDentroEstado, False, False)
                        End If

                        'Valor Desconto 1
                        RateiaDescontoNota(dt, rw, ValorDesconto, ValorTotalItensPromocao, UltimoItemPromocao, NaoConcederDescontoGeralItensPromocao, False, ValorDiferencaDescontoUnitario, ValorDiferencaDescontoPorcentagem, ValorDiferencaDescontoItem)
                        ' Promotion percentage discount on the item total, rounded to cents.
                        ' Example: Total 200.00 at 10% gives 20.00.
                        Dim ValorUnitarioDesconto As Decimal = Format(((dt.Rows(rw)("Total") * modiPDV.RetornaZero(dt.Rows(rw)("PercentualDescontoRegraPromocao"))) / 100), "0.00")

                        'Valor Desconto 2
                        ValorDiferencaDescontoPorcentagem += ValorUnitarioDesconto

                        'Valor Desconto 3
                        ValorDiferencaDescontoPorcentagem += Format((dt.Rows(rw)("Quantidade") * modiPDV.RetornaZero(dt.Rows(rw)("ValorDescontoUnitarioRegraPromocao"))), "0.00")
                        ' The item's own percentage applies to the total after the promotion
                        ' percentage. Example: (200.00 - 20.00) * 5% gives 9.00. The discounts
                        ' are stacked on top of whatever ValorDiferencaDescontoPorcentagem
                        ' holds after RateiaDescontoNota.
                        ValorDiferencaDescontoPorcentagem += Format((((dt.Rows(rw)("Total") - ValorUnitarioDesconto) * dt.Rows(rw)("PercentualDesconto")) / 100), "0.00")
                        ' Item unit discount times quantity, rounded to cents. Example: 4 units at
                        ' 0.25 add 1.00. With the figures above, the item discount becomes 20.00 +
                        ' 9.00 + 1.00, plus any promotion unit discount and the general-discount
                        ' share.
                        ValorDiferencaDescontoPorcentagem += Format((dt.Rows(rw)("Quantidade") * modiPDV.RetornaZero(dt.Rows(rw)("ValorDescontoUnitario"))), "0.00")

                        'Valor Acrescimo 1
                        Try
                            ' Surcharge share in proportion to the item's total, rounded to
                            ' cents. The last row takes whatever is left, so the shares add up
                            ' exactly to ValorAcrescimo. Example: 10.00 over items 30 and 70
                            ' gives 3.00, then 10.00 - 3.00 = 7.00. A zero ValorTotalProdutos
                            ' makes the division throw, and the share falls to 0.
                            ValorAcrescimoItem = Format(ValorAcrescimo * (dt.Rows(rw)("Total") / ValorTotalProdutos), "0.00")

                            ' Only the last row takes the remainder; every earlier row adds its
                            ' rounded share to the accumulator. Example: 10.00 over items of 20,
                            ' 20 and 60 gives 2.00 and 2.00, then 10.00 - 4.00 = 6.00 for the last
                            ' row.
                            If rw = dt.Rows.Count - 1 Then
                                ' An accumulator of 0 on the last row means no earlier row
                                ' received any surcharge. This happens for a single-item sale, or
                                ' when the earlier shares rounded to 0.00. The last row then takes
                                ' the full surcharge, the same result the subtraction would give.
                                If ValorAcumuladoAcrescimo = 0 Then
                                    ValorAcrescimoItem = ValorAcrescimo
                                Else
                                    ValorAcrescimoItem = ValorAcrescimo - ValorAcumuladoAcrescimo
                                End If
                            Else
                                ValorAcumuladoAcrescimo += ValorAcrescimoItem
                            End If

                        Catch ex As Exception
                            ' The item still goes on to be taxed and saved. Only its surcharge
                            ' share becomes 0, and nothing is added to the accumulator for it.
                            ValorAcrescimoItem = 0
                        End Try

                        'Valor Acrescimo 2
                        Try
                            ' A zero Quantidade or a zero ValorTotalProdutos throws here, and
                            ' the unit surcharge is left at 0.
                            ValorAcrescimoUnitario = (ValorAcrescimo * (dt.Rows(rw)("Total") / ValorTotalProdutos)) / dt.Rows(rw)("Quantidade")
                        Catch ex As Exception
                            ValorAcrescimoUnitario = 0
                        End Try

                        'Valor Frete
                        Try
                            ' Freight is split the same way, with the remainder on the last
                            ' row. Example: 10.00 over three equal items gives 3.33, 3.33 and
                            ' 3.34. A negative share, which can happen when the rounded
                            ' earlier shares exceed the freight, is clamped to 0.
                            ValorFreteItem = Format(ValorFrete * (dt.Rows(rw)("Total") / ValorTotalProdutos), "0.00")
                            If rw = dt.Rows.Count - 1 Then
                                If ValorAcumuladoFrete = 0 Then
                                    ValorFreteItem = ValorFrete
                                Else
                                    ValorFreteItem = ValorFrete - ValorAcumuladoFrete
                                End If
                            Else
                                ValorAcumuladoFrete += ValorFreteItem
                            End If
                            If modiPDV.RetornaZero(ValorFreteItem) < 0 Then ValorFreteItem = 0
                        Catch ex As Exception
                            ' As with the surcharge, a failure only zeroes this item's freight
                            ' share. The accumulator keeps whatever it held before.
                            ValorFreteItem = 0
                        End Try

                        ' Taxable value of the item: gross total plus its surcharge share,
                        ' minus all the discounts stacked above. Freight is not part of it.
                        ' Freight enters only the effective ICMS base further down.
                        Dim ValorTotal As Decimal = dt.Rows(rw)("Total") + ValorAcrescimoItem - ValorDiferencaDescontoPorcentagem

                        ' The service and merchandise totals use the gross item Total, before
                        ' discounts and surcharge.
                        If CalcularISSQN Then
                            ' These totals grow inside the loop. If a later item fails to save,
                            ' the call ends before the totals are written at all.
                            ValorTotalServicos += dt.Rows(rw)("Total")
                        Else
                            ValorTotalMercadorias += dt.Rows(rw)("Total")
                        End If

                        ' Both ISSQN values start at 0 for each item. An item whose product does
                        ' not pay ISSQN, or whose rate is still 0 after the fallback, saves 0.
                        AliquotaISSQN = 0
                        ValorISSQN = 0

                        ' ISSQN depends on the product's CalcularISSQN flag, not on the
                        ' Familia test above. A zero item rate falls back to the company's
                        ' ISSQN rate. That rate is written back into dt, so the AliqISSQN
                        ' saved with the item shows the fallback.
                        If UCase(modiPDV.RetornaBranco(dt.Rows(rw)("CalcularISSQN"))) = "TRUE" Then
                            If modiPDV.RetornaZero(dt.Rows(rw)("AliqISSQN")) = 0 Then dt.Rows(rw)("AliqISSQN") = ISSQN
                            If modiPDV.RetornaZero(dt.Rows(rw)("AliqISSQN")) > 0 Then
                                ' ISSQN is charged on the taxable value, after discounts and
                                ' surcharge. Example: 180.00 at 5% gives 9.00.
                                ValorISSQN = Format((ValorTotal * dt.Rows(rw)("AliqISSQN")) / 100, "0.00")
                            End If
                        End If

                        ' Candidate ICMS rules for this item. In every criterion a blank or
                        ' zero column acts as "any". TipoPessoa 2, ContribuinteICMS 2 and
                        ' InscricaoEstadual 2 also mean "any", and Origem 99 means any origin.
                        ' NCM and CEST match when the item's code starts with the rule's code.
                        ' The left joins return one row per linked company, nature, client or NCM, so
                        ' one rule can appear several times.
                        SQL = " Select r.Cod, "
                        ' Every value read from the chosen rule is wrapped in ISNULL, so the
                        ' filters and reads below compare numbers and strings, never DBNull. The
                        ' selected TipoPessoa defaults to 2. Origem defaults to 0, which matches
                        ' only origin 0, not every origin.
                        SQL += " isnull(remp.CodEmpresas,0) as CodEmpresas, "
                        SQL += " isnull(rcli.CodClientes,0) as CodClientes, "
                        SQL += " isnull(r.InscricaoEstadual,0) as InscricaoEstadual, "
                        SQL += " isnull(r.CodProdutos,0) as CodProdutos, "
                        SQL += " isnull(rnat.CodNaturezaOperacao,0) as CodNaturezaOperacao, "
                        SQL += " isnull(r.CFOP,'') as CFOP, "
                        SQL += " isnull(r.CodClientesAtividadeFiscal,0) as CodClientesAtividadeFiscal, "
                        SQL += " isnull(r.Regiao,'') as Regiao, "
                        SQL += " isnull(r.CodRegime,0) as CodRegime, "
                        SQL += " isnull(r.TipoPessoa,2) as TipoPessoa, "
                        SQL += " isnull(r.MVA,0) as MVA, "
                        SQL += " isnull(r.Aliquota,0) as Aliquota, "
                        SQL += " isnull(r.AliquotaST,0) as AliquotaST, "
                        SQL += " isnull(r.Base,0) as Base, "
                        SQL += " isnull(r.BaseST,0) as BaseST, "
                        SQL += " isnull(r.CST,'') as CST, "
                        SQL += " isnull(r.CSOSN,'') as CSOSN, "
                        SQL += " isnull(rncm.NCM,'') as NCM, "
                        SQL += " isnull(rncm.CEST,'') as CEST, "
                        SQL += " isnull(r.CodMensagensDocumentos,0) as CodMensagensDocumentos, "
                        SQL += " isnull(r.NaoCalcularIPI,0) as NaoCalcularIPI, "
                        SQL += " isnull(r.IncluirIPIBaseICMS,0) as IncluirIPIBaseICMS, "
                        SQL += " isnull(r.NaoSubtrairICMSProprioDaST,0) as NaoSubtrairICMSProprioDaST, "
                        SQL += " isnull(r.Origem,0) as Origem, "
                        SQL += " isnull(r.ContribuinteICMS,0) as ContribuinteICMS, "
                        SQL += " isnull(r.CodProdutosCategoriaFiscal,0) as CodProdutosCategoriaFiscal, "
                        SQL += " isnull(r.CFOPDestino,'') as CFOPDestino, "
                        SQL += " isnull(r.Mensagem, '') as Mensagem, "
                        SQL += " isnull(r.AliquotaICMDiferido,0) as AliquotaICMDiferido, "
                        SQL += " isnull(r.NaoConsiderarMVaST,0) as NaoConsiderarMVaST, "
                        SQL += " isnull(r.SubtrairICMdaSTreduzindoBaseST,0) as SubtrairICMdaSTreduzindoBaseST, "
                        SQL += " isnull(r.PercentualCargaTributariaMedia,0) as PercentualCargaTributariaMedia, "
                        SQL += " r.CodigoBeneficioFiscal,"
                        SQL += " isnull(r.CodigoMotivoDesoneracaoICMS,0) as CodigoMotivoDesoneracaoICMS,"
                        SQL += " isnull(r.desconsiderarIcmsDesoneradoTotalNF, 0) as desconsiderarIcmsDesoneradoTotalNF,"
                        SQL += " isnull(r.AliquotaFCPICMS, 0) as AliquotaFCPICMS, "
                        SQL += " isnull(r.CalcularValorFCPBaseCheia, 0) as CalcularValorFCPBaseCheia, "
                        SQL += " isnull(r.PrecoAbaixoPauta, 0) as PrecoAbaixoPauta,  "
                        SQL += " isnull(r.TipoCalculoDIFAL, 1) as TipoCalculoDIFAL, "
                        SQL += " isnull(r.FormatoCalculoBaseICMSIPI, 1) as FormatoCalculoBaseICMSIPI,"
                        SQL += " isnull(r.NaoCalcularDIFAL,0) as NaoCalcularDIFAL, "
                        SQL += " isnull(r.BaseCalculoDIFAL,0) as BaseCalculoDIFAL, "
                        SQL += " isnull(r.CodigoCreditoPresumido,0) as CodigoCreditoPresumido, "
                        SQL += " isnull(r.PercentualCreditoPresumido,0) as PercentualCreditoPresumido, "
                        SQL += " isnull(r.CodigoBeneficioFiscalReducaoBaseCalculo,0) as CodigoBeneficioFiscalReducaoBaseCalculo "
                        ' The four link tables are left-joined. A rule with no link row for a
                        ' criterion comes back with 0 or blank there and passes as a wildcard.
                        SQL += " From TAB_RegrasICMS r "
                        SQL += " Left Join TAB_RegrasICMSEmpresas remp on remp.CodRegrasICMS = r.Cod "
                        SQL += " Left Join TAB_RegrasICMSNaturezaOperacao rnat on rnat.CodRegrasICMS = r.Cod "
                        SQL += " Left Join TAB_RegrasICMSNCM rncm on rncm.CodRegrasICMS = r.Cod "
                        SQL += " Left Join TAB_RegrasICMSClientes rcli on rcli.CodRegrasICMS = r.Cod "
                        ' CodEmpresa, CodNatureza and CodCliente are Integers, so concatenating
                        ' them yields digits only. Text values taken from the item are quoted with
                        ' their single quotes doubled.
                        SQL += " Where (isnull(remp.codEmpresas,0) = 0 or isnull(remp.codEmpresas,0) = " & CodEmpresa & ")"
                        SQL += " And r.Ativo = 1 "
                        SQL += " And (isnull(rnat.CodNaturezaOperacao,0) = 0 or rnat.CodNaturezaOperacao = " & CodNatureza & ")"
                        SQL += " And (isnull(rcli.CodClientes,0) = 0 or rcli.CodClientes = " & CodCliente & ")"
                        SQL += " And (isnull(r.CodProdutos,0) = 0 or r.CodProdutos = " & dt.Rows(rw)("CodProdutos") & ")"
                        ' The CFOP compared here is the one chosen by the Familia test. The ST
                        ' variant chosen later for CST 60 or CSOSN 500 plays no part in rule
                        ' matching.
                        SQL += " And (isnull(r.CFOP,'') = '' or r.CFOP = '" & Replace(CFOP, "'", "''") & "')"
                        SQL += " And (isnull(r.CodClientesAtividadeFiscal,0) = 0 or r.CodClientesAtividadeFiscal = " & dtCliente.Rows(0)("CodClientesAtividadeFiscal") & ")"
                        SQL += " And (isnull(r.CodProdutosCategoriaFiscal,0) = 0 or r.CodProdutosCategoriaFiscal = " & dt.Rows(rw)("CodProdutosCategoriaFiscal") & ")"
                        ' The rule's CodRegime is compared with the client's
                        ' OptantePeloSimples flag, not with the company's CRT.
                        SQL += " And (isnull(r.CodRegime,0) = 0 or r.CodRegime = " & dtCliente.Rows(0)("OptantePeloSimples") & ")"
                        SQL += " And (isnull(r.Regiao,'') = '' or isnull(r.Regiao, '') = 'I' or replace(isnull(regiao,''), 'PI', '') like '%I%') "
                        ' A rule with a null TipoPessoa counts as 0 in this WHERE, so it matches
                        ' only a client whose TipoPessoa reads as false. Its selected column shows
                        ' 2 all the same.
                        If ConversorHelper.Bool(dtCliente.Rows(0)("TipoPessoa")) Then
                            SQL += " And (isnull(r.TipoPessoa,0) = 2 or r.TipoPessoa = 1)"
                        Else
                            SQL += " And (isnull(r.TipoPessoa,0) = 2 or isnull(r.TipoPessoa,0) = 0)"
                        End If

                        SQL += " And (isnull(rncm.NCM,'') = '' or '" & Replace(dt.Rows(rw)("NCM").ToString, "'", "''") & "' like CONVERT(varchar,rncm.NCM) + '%')"
                        SQL += " And (isnull(rncm.CEST,'') = '' or '" & Replace(dt.Rows(rw)("CEST").ToString, "'", "''") & "' like CONVERT(varchar,rncm.CEST) + '%')"
                        ' A rule origin of 99 matches every item, while a null rule origin counts
                        ' as 0.
                        SQL += " And (isnull(r.Origem,0) = 99 or isnull(r.Origem, 0) = " & dt.Rows(rw)("Origem") & ")"
                        ' Unlike the TipoPessoa branches, the second test here reads the raw
                        ' column. A rule with a null ContribuinteICMS therefore passes for neither
                        ' kind of client.
                        If ConversorHelper.Bool(dtCliente.Rows(0)("ContribuinteICMS")) Then
                            SQL += " And (isnull(r.ContribuinteICMS,0) = 2 or r.ContribuinteICMS = 1) "
                        Else
                            SQL += " And (isnull(r.ContribuinteICMS,0) = 2 or r.ContribuinteICMS = 0) "
                        End If
                        ' This test is the same for every client: only rules with
                        ' InscricaoEstadual 0 or 2 take part. A rule with a null value passes
                        ' neither test.
                        SQL += " And (isnull(r.InscricaoEstadual,0) = 2 or r.InscricaoEstadual = 0) "

                        ' The query is built and run again for each item, because product, NCM,
                        ' CEST, origin, category and CFOP can differ between items.
                        dtTabISSQN = modiDB.GeraTabela(SQL.ToString, "tab")
                        ' Reset so that an item with no surviving rule takes the product fallback
                        ' instead of the previous item's rule.
                        CodRegraICMSNCMSCEST = 0
                        ' Narrow the matching rules one criterion at a time. Each filter runs
                        ' only when at least one row matches that criterion exactly. A
                        ' specific rule therefore beats a wildcard rule (0 or blank), and a
                        ' filter never empties the set. The order of the filters sets the
                        ' precedence: company, then nature, client, CFOP, and so on. Later
                        ' filters only choose among the rows that earlier ones kept.
                        If Not dtTabISSQN Is Nothing Then
                            If dtTabISSQN.Rows.Count > 0 Then
                                Dim dr() As DataRow
                                ' Company filter. Example: rules linked to companies 0 and 3, with
                                ' CodEmpresa 3, keep only the company-3 row; with no company-3
                                ' row, both stay.
                                dr = dtTabISSQN.Select("CodEmpresas=" & CodEmpresa)
                                If dr.Count > 0 Then
                                    ' The loop runs backwards, so removing row k does not shift
                                    ' the rows still to be checked.
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If dtTabISSQN.Rows(k)("CodEmpresas") <> CodEmpresa Then
                                            ' Rows.Remove takes the row out of the table, so the
                                            ' later Select calls and the final Rows(0) see only
                                            ' the survivors.
                                            dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        End If
                                    Next
                                End If

                                ' After the WHERE, every row has nature 0 or CodNatureza. This
                                ' keeps just the CodNatureza rows when there are any.
                                dr = dtTabISSQN.Select("CodNaturezaOperacao=" & CodNatureza)
                                If dr.Count > 0 Then
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If dtTabISSQN.Rows(k)("CodNaturezaOperacao") <> CodNatureza Then
                                            dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        End If
                                    Next
                                End If

                                ' Client filter on the same pattern: the rows here carry either 0
                                ' or CodCliente.
                                dr = dtTabISSQN.Select("CodClientes=" & CodCliente)
                                If dr.Count > 0 Then
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If dtTabISSQN.Rows(k)("CodClientes") <> CodCliente Then
                                            dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        End If
                                    Next
                                End If

                                ' After the WHERE, each row's CFOP is blank or the item's CFOP.
                                ' This keeps the CFOP-specific rules when any exist.
                                dr = dtTabISSQN.Select("CFOP='" & CFOP & "'")
                                If dr.Count > 0 Then
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If dtTabISSQN.Rows(k)("CFOP") <> CFOP Then
                                            dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        End If
                                    Next
                                End If

                                ' The WHERE left only InscricaoEstadual 0 or 2 rows. This keeps
                                ' the 0 rows when there are any.
                                dr = dtTabISSQN.Select("InscricaoEstadual=0")
                                If dr.Count > 0 Then
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If dtTabISSQN.Rows(k)("InscricaoEstadual") <> "0" Then
                                            dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        End If
                                    Next
                                End If

                                ' Activity filter on the client's CodClientesAtividadeFiscal.
                                ' Since the WHERE admits only 0 or that code, a client whose
                                ' activity is 0 keeps every row.
                                dr = dtTabISSQN.Select("CodClientesAtividadeFiscal=" & dtCliente.Rows(0)("CodClientesAtividadeFiscal"))
                                If dr.Count > 0 Then
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If dtTabISSQN.Rows(k)("CodClientesAtividadeFiscal") <> dtCliente.Rows(0)("CodClientesAtividadeFiscal") Then
                                            dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        End If
                                    Next
                                End If

                                ' Rows with regime 0 are dropped once any row carries the client's
                                ' OptantePeloSimples value.
                                dr = dtTabISSQN.Select("CodRegime=" & dtCliente.Rows(0)("OptantePeloSimples"))
                                If dr.Count > 0 Then
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If dtTabISSQN.Rows(k)("CodRegime") <> dtCliente.Rows(0)("OptantePeloSimples") Then
                                            dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        End If
                                    Next
                                End If

                                ' Person-type filter. The rows hold 0, 1 or 2 here. An exact match
                                ' on the client's type removes the rows with 2.
                                If ConversorHelper.Bool(dtCliente.Rows(0)("TipoPessoa")) Then
                                    dr = dtTabISSQN.Select("TipoPessoa=1")
                                Else
                                    dr = dtTabISSQN.Select("TipoPessoa=0")
                                End If

                                If dr.Count > 0 Then
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If ConversorHelper.Bool(dtCliente.Rows(0)("TipoPessoa")) Then
                                            If dtTabISSQN.Rows(k)("TipoPessoa") <> "1" Then dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        Else
                                            If dtTabISSQN.Rows(k)("TipoPessoa") <> "0" Then dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        End If
                                    Next
                                End If

                                dr = dtTabISSQN.Select("Regiao = 'I' or Regiao like '%I%'")
                                If dr.Count > 0 Then
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If Not dtTabISSQN.Rows(k)("Regiao").ToString.Replace("PI", "").Contains("I") Then dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                    Next
                                End If

                                ' Product filter: a rule for this exact product beats the rules
                                ' with product 0.
                                dr = dtTabISSQN.Select("CodProdutos=" & dt.Rows(rw)("CodProdutos"))
                                If dr.Count > 0 Then
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If dtTabISSQN.Rows(k)("CodProdutos") <> dt.Rows(rw)("CodProdutos") Then
                                            dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        End If
                                    Next
                                End If

                                Dim sNCM As String = String.Empty
                                ' Longest-prefix match on the NCM, from 8 characters down to
                                ' 1. Once one length has matched, every surviving row has
                                ' exactly that NCM, so shorter prefixes find nothing and
                                ' change nothing. Example: NCM "85171231" with rules for
                                ' "8517" and "851712" keeps only the "851712" rule. Rows with
                                ' a blank NCM are dropped as soon as any prefix matches.
                                For i As Integer = 0 To 7
                                    ' Mid returns the whole code when the NCM is shorter than the
                                    ' requested length, so the same prefix may be tried more than
                                    ' once, which changes nothing. Example: NCM "8517" is tried as
                                    ' "8517" five times, then as "851", "85" and "8".
                                    sNCM = Mid(dt.Rows(rw)("NCM"), 1, 8 - i)
                                    dr = dtTabISSQN.Select("NCM = '" & sNCM & "'")
                                    If dr.Count > 0 Then
                                        For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                            If dtTabISSQN.Rows(k)("NCM") <> sNCM Then
                                                dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                            End If
                                        Next
                                    End If
                                Next

                                Dim sCEST As String = String.Empty
                                ' Same longest-prefix narrowing for the CEST, from 7
                                ' characters down to 1.
                                For i As Integer = 0 To 6
                                    ' As with the NCM, a short CEST repeats the full code in the
                                    ' first steps. The CEST narrowing works only on the rows the
                                    ' NCM step kept.
                                    sCEST = Mid(dt.Rows(rw)("CEST"), 1, 7 - i)
                                    dr = dtTabISSQN.Select($"CEST = '{sCEST}'")
                                    If dr.Count > 0 Then
                                        For m As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                            If dtTabISSQN.Rows(m)("CEST") <> sCEST Then
                                                dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(m))
                                            End If
                                        Next
                                    End If
                                Next

                                ' Origin filter: once a rule for the item's exact origin exists,
                                ' the rules with 99 are dropped.
                                dr = dtTabISSQN.Select("Origem=" & dt.Rows(rw)("Origem"))
                                If dr.Count > 0 Then
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If dtTabISSQN.Rows(k)("Origem") <> dt.Rows(rw)("Origem") Then
                                            dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        End If
                                    Next
                                End If
                                ' Fiscal category filter on the same pattern: category 0 rules
                                ' give way to rules for the item's category.
                                dr = dtTabISSQN.Select("CodProdutosCategoriaFiscal=" & dt.Rows(rw)("CodProdutosCategoriaFiscal"))
                                If dr.Count > 0 Then
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If dtTabISSQN.Rows(k)("CodProdutosCategoriaFiscal") <> dt.Rows(rw)("CodProdutosCategoriaFiscal") Then
                                            dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        End If
                                    Next
                                End If
                                ' The taxpayer filter comes last, so it only breaks ties left by
                                ' every earlier criterion.
                                If ConversorHelper.Bool(dtCliente.Rows(0)("ContribuinteICMS")) Then
                                    dr = dtTabISSQN.Select("ContribuinteICMS=1")
                                Else
                                    dr = dtTabISSQN.Select("ContribuinteICMS=0")
                                End If

                                If dr.Count > 0 Then
                                    For k As Integer = dtTabISSQN.Rows.Count - 1 To 0 Step -1
                                        If ConversorHelper.Bool(dtCliente.Rows(0)("ContribuinteICMS")) Then
                                            If dtTabISSQN.Rows(k)("ContribuinteICMS") <> "1" Then dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        Else
                                            If dtTabISSQN.Rows(k)("ContribuinteICMS") <> "0" Then dtTabISSQN.Rows.Remove(dtTabISSQN.Rows(k))
                                        End If
                                    Next
                                End If
                            End If
                        End If

                        If Not dtTabISSQN Is Nothing Then
                            If dtTabISSQN.Rows.Count > 0 Then
                                ' When several rules still survive the filters, the first
                                ' remaining row supplies every rule value.
                                CodRegraICMSNCMSCEST = dtTabISSQN.Rows(0)("Cod")
                                ' CST, CSOSN and CFOPDestino come straight from the rule. ISNULL
                                ' makes them blank rather than DBNull when the rule leaves them
                                ' empty, and a blank CST or CSOSN is then caught by the checks
                                ' further down.
                                CST = dtTabISSQN.Rows(0)("CST")
                                CSOSN = dtTabISSQN.Rows(0)("CSOSN")
                                ' Aliquota and Base are the rule's ICMS rate and base percentage.
                                ' A 0 base turns CST 00/20 into CST 20 with a zero base, and makes
                                ' the CST 60 effective base a full one.
                                AliquotaICM = dtTabISSQN.Rows(0)("Aliquota")
                                PercentualReducaoBaseICM = dtTabISSQN.Rows(0)("Base")
                                CFOPDestino = dtTabISSQN.Rows(0)("CFOPDestino")
                                CodigoBeneficioFiscalReducaoBaseCalculo = dtTabISSQN.Rows(0)("codigoBeneficioFiscalReducaoBaseCalculo")
                                PercentualCreditoPresumido = dtTabISSQN.Rows(0)("PercentualCreditoPresumido")
                                CodigoCreditoPresumido = dtTabISSQN.Rows(0)("CodigoCreditoPresumido")
                            End If
                        End If

                        ' No matching rule: CST, CSOSN, base percentage and rate come from the
                        ' product. The nature's CST or CSOSN replaces the product's value
                        ' unless it is blank or "0".
                        If CodRegraICMSNCMSCEST = 0 Then
                            ' The fallback reads the product's own CST, CSOSN, BaseICM and
                            ' AliquotaICM. ISNULL in the item query makes the codes blank when
                            ' they are missing.
                            CST = dt.Rows(rw)("CST")
                            CSOSN = dt.Rows(rw)("CSOSN")
                            PercentualReducaoBaseICM = dt.Rows(rw)("BaseICM")
                            AliquotaICM = dt.Rows(rw)("AliquotaICM")

                            If CSTCli <> "0" And CSTCli <> "" Then CST = CSTCli
                            If CSOSNcli <> "0" And CSOSNcli <> "" Then CSOSN = CSOSNcli
                        End If

                        ' Service items skip this whole block, so their CST and CSOSN are neither
                        ' chosen again nor checked, and they may be saved blank.
                        If Not CalcularISSQN Then
                            ' CST 00 and 20 are chosen again from the base percentage: 100
                            ' means 00, anything else 20. Example: ValorTotal 100.00, base
                            ' 80%, rate 18% gives base 80.00, ICM 14.40 and exempt 20.00.
                            If CST = "00" Or CST = "20" Then
                                ' Exactly 100 keeps the code as 00 or turns it into 00. Any other
                                ' percentage, including a 0 from a rule without a base, gives 20.
                                If PercentualReducaoBaseICM = 100 Then
                                    CST = "00"
                                Else
                                    CST = "20"
                                End If

                                ValorBase = Format((ValorTotal * PercentualReducaoBaseICM) / 100, "0.00")
                                PercentualAliquotaICM = AliquotaICM
                                ' The ICM is taken from the already rounded base. The "###,##0.00"
                                ' text is converted back to Decimal on assignment, under the
                                ' current culture.
                                ValorICM = Format((ValorBase * PercentualAliquotaICM) / 100, "###,##0.00")
                                ValorIsentoICM = Format(ValorTotal, "0.00") - ValorBase
                                ' ValorOutrasICM is set to 0 explicitly for CST 00 and 20. The CST
                                ' 10, 70 and 30 branch leaves it at the 0 set at the top of the
                                ' loop.
                                ValorOutrasICM = 0
                            End If

                            ' CST 10 and 70 are chosen again the same way. CST 30 computes the
                            ' ICM and then clears it, so the whole value goes to the exempt
                            ' amount.
                            If CST = "10" Or CST = "70" Or CST = "30" Then

                                If CST = "10" Or CST = "70" Then
                                    If PercentualReducaoBaseICM = 100 Then
                                        CST = "10"
                                    Else
                                        CST = "70"
                                    End If
                                End If

                                ' Same base and rate arithmetic as for CST 00/20. Example: 200.00
                                ' at base 100% and rate 12% gives base 200.00, ICM 24.00 and
                                ' exempt 0.00.
                                ValorBase = Format((ValorTotal * PercentualReducaoBaseICM) / 100, "0.00")
                                PercentualAliquotaICM = AliquotaICM
                                ValorICM = Format((ValorBase * PercentualAliquotaICM) / 100, "###,##0.00")
                                ' For CST 30 the base is cleared before the exempt amount is
                                ' worked out. Example: a taxable value of 200.00 gives exempt
                                ' 200.00.
                                If CST = "30" Then
                                    ValorBase = 0
                                    PercentualAliquotaICM = 0
                                    ValorICM = 0
                                End If
                                ValorIsentoICM = Format(ValorTotal, "0.00") - ValorBase
                            End If

                            ' Runs after the CST has been chosen again above, so it sees the
                            ' final code. CST 60 switches to the ST variant of the CFOP unless
                            ' the rule set a CFOPDestino.
                            Select Case CST
                                ' These cases act only when the CST matches. Codes 00, 10, 20, 30
                                ' and 70 pass through this Select untouched, keeping the amounts
                                ' set above.
                                Case "40", "41"
                                    ValorBase = 0
                                    PercentualAliquotaICM = 0
                                    ValorICM = 0
                                    ValorIsentoICM = ValorTotal
                                    ValorOutrasICM = 0
                                ' 50 and 51 send the whole taxable value to "outras" instead of
                                ' exempt.
                                Case "50", "51"
                                    ValorBase = 0
                                    PercentualAliquotaICM = 0
                                    ValorICM = 0
                                    ValorIsentoICM = 0
                                    ValorOutrasICM = ValorTotal
                                Case "60"
                                    If CFOPDestino = "" Then
                                        CFOP = RetornaCodigoFiscal(CodNatureza, OperacaoDentroEstado, True, False)
                                    End If
                                    ' No ICMS of its own is recorded for CST 60. The effective
                                    ' ICMS block below fills the separate effective fields.
                                    ValorBase = 0
                                    PercentualAliquotaICM = 0
                                    ValorICM = 0
                                    ValorIsentoICM = 0
                                    ValorOutrasICM = ValorTotal
                                Case "90"
                                    ' CST 90 computes ICMS only when there is a base
                                    ' percentage and the nature gives no CST. Otherwise the
                                    ' whole value goes to "outras".
                                    If PercentualReducaoBaseICM > 0 And CSTCli = "" Then
                                        ' With the nature's CST blank, the rule's or product's
                                        ' base and rate apply. Example: 100.00 at base 50% and
                                        ' rate 18% gives base 50.00 and ICM 9.00, with exempt and
                                        ' "outras" left at 0.
                                        ValorBase = Format((ValorTotal * PercentualReducaoBaseICM) / 100, "0.00")
                                        PercentualAliquotaICM = AliquotaICM
                                        ValorICM = Format((ValorBase * PercentualAliquotaICM) / 100, "###,##0.00")
                                    Else
                                        ValorBase = 0
                                        PercentualAliquotaICM = 0
                                        ValorICM = 0
                                        ValorIsentoICM = 0
                                        ValorOutrasICM = ValorTotal
                                    End If
                            End Select

                            ' For a Simples Nacional company any ICMS computed above is thrown
                            ' away and the whole value goes to "outras". A CSOSN is then
                            ' required. CST defaults to "40" so that the ST field is still
                            ' filled.
                            If EmpresaOptanteSimplesNacional Then
                                ValorBase = 0
                                PercentualAliquotaICM = 0
                                ValorICM = 0
                                ValorIsentoICM = 0
                                ValorOutrasICM = ValorTotal

                                ' The CSOSN is checked only here, for merchandise items of a
                                ' Simples company. The error stops the call after the earlier
                                ' items were already saved.
                                If CSOSN = "" Or CSOSN = "0" Then
                                    CalculaImpostos = "Erro: Empresa optante pelo simples sem a informação do código do CSOSN, verifique. Produto: " & dt.Rows(rw)("CodProdutos")
                                    Exit Function
                                Else
                                    ' The "40" default only fills a blank CST. It does not change
                                    ' the amounts, which are already in "outras".
                                    If CST = "" Then CST = "40"
                                    ' CSOSN 500 switches to the ST CFOP the same way CST 60 does,
                                    ' again only when no rule CFOPDestino exists.
                                    If CSOSN = "500" Then
                                        If CFOPDestino = "" Then
                                            CFOP = RetornaCodigoFiscal(CodNatureza, OperacaoDentroEstado, True, False)
                                        End If
                                    End If
                                End If
                            Else
                                ' For a normal-regime company a blank or "0" CST stops the call.
                                ' The CSOSN is not checked on this path.
                                If CST = "" Or CST = "0" Then
                                    CalculaImpostos = "Erro: Código do CST não informado, verifique. Produto: " & dt.Rows(rw)("CodProdutos")
                                    Exit Function
                                End If
                            End If

                            ' Effective ICMS for CST 60 or CSOSN 500. The rate is the
                            ' product's own rate, or the company's internal rate when the
                            ' product has none. A base of 0 counts as 100%. The base includes
                            ' the freight share. Example: 100.00 + 10.00 freight, base 100%,
                            ' rate 18% gives base 110.00 and ICMS 19.80. When the rate is 0
                            ' the base stays 0.
                            If CST = "60" Or CSOSN = "500" Then
                                ' The product's own AliquotaICM column is read here even when a
                                ' rule supplied a rate. A rule's Aliquota therefore does not reach
                                ' the effective ICMS.
                                If modiPDV.RetornaZero(dt.Rows(rw)("AliquotaICM")) > 0 Then
                                    PercentualAliquotaICM = dt.Rows(rw)("AliquotaICM")
                                Else
                                    ' The company's AliquotaInterna, ISNULL'd to 0, is the
                                    ' fallback. When it is 0 as well, the effective base and ICMS
                                    ' stay 0.
                                    PercentualAliquotaICM = dtCalculaImpostos.Rows(0)("AliquotaInterna")
                                End If

                                ' Changing 0 to 100 here affects only the effective base, because
                                ' the base percentage is not among the saved fields.
                                If PercentualReducaoBaseICM = 0 Then PercentualReducaoBaseICM = 100

                                ' Freight enters this base but not ValorTotal, so the ordinary
                                ' ICMS fields and the transparency amounts never include it.
                                If PercentualAliquotaICM <> 0 Then ValorBaseICMEfetivo = Format((((ValorTotal + ValorFreteItem) * PercentualReducaoBaseICM) / 100), "0.00")
                                PercentualAliquotaICMEfetivo = PercentualAliquotaICM
                                ' The item's own ICMS rate must stay 0 for these codes; only
                                ' the effective fields carry the rate.
                                PercentualAliquotaICM = 0

                                ValorICMEfetivo = Format((ValorBaseICMEfetivo * PercentualAliquotaICMEfetivo) / 100, "###,##0.00")

                                ' An OptanteROTST company records no effective ICMS.
                                If OptanteROTST Then
                                    ' OptanteROTST is read once from the company, so this clears
                                    ' the effective values of every CST 60 and CSOSN 500 item
                                    ' alike.
                                    ValorICMEfetivo = 0
                                    PercentualAliquotaICMEfetivo = 0
                                    ValorBaseICMEfetivo = 0
                                End If

                            End If
                        Else
                            ' Service items carry no ICMS; the whole value goes to "outras".
                            ValorBase = 0
                            PercentualAliquotaICM = 0
                            ValorICM = 0
                            ValorIsentoICM = 0
                            ValorOutrasICM = ValorTotal
                        End If

                        ' The per-item fields written back to TAB_PreVendaItens. The rate goes as
                        ' text rounded to two places; the amounts go as Decimals.
                        arFields.Add("PercentualAliquotaICM")
                        arValues.Add(Format(PercentualAliquotaICM, "0.00"))
                        arFields.Add("ValorBase")
                        arValues.Add(ValorBase)
                        arFields.Add("ValorICM")
                        arValues.Add(ValorICM)
                        arFields.Add("ValorIsentoICM")
                        arValues.Add(ValorIsentoICM)
                        arFields.Add("ValorOutrasICM")
                        arValues.Add(ValorOutrasICM)
                        arFields.Add("ST")
                        ' The ST field is the origin digit followed by the CST. Example:
                        ' origin 0 and CST "20" give "020".
                        arValues.Add(dt.Rows(rw)("Origem") & CST)
                        arFields.Add("PercentualAliquotaICMEfetivo")
                        arValues.Add(PercentualAliquotaICMEfetivo)
                        arFields.Add("ValorBaseICMEfetivo")
                        arValues.Add(ValorBaseICMEfetivo)
                        arFields.Add("ValorICMEfetivo")
                        arValues.Add(ValorICMEfetivo)

                        ' The rule's CFOPDestino takes precedence over every CFOP chosen
                        ' above, including the ST switches for CST 60 and CSOSN 500.
                        If CFOPDestino <> "" Then CFOP = CFOPDestino

                        ' A blank CFOP is caught only after the ICMS work. The item is then not
                        ' saved, and the call ends with the earlier items already written.
                        If CFOP = "" Then
                            CalculaImpostos = "Erro: CFOP não informado na Natureza de Operação ou no Produto " & dt.Rows(rw)("CodProdutos") & "! Verifique."
                            Exit Function
                        End If

                        ' The CSOSN is saved for every item, including items of normal-regime
                        ' companies, where it is the rule's or product's value without any check.
                        arFields.Add("CFOP")
                        arValues.Add(CFOP)
                        arFields.Add("CSOSN")
                        arValues.Add(CSOSN)
                        arFields.Add("ValorISSQN")
                        arValues.Add(ValorISSQN)
                        arFields.Add("AliqISSQN")
                        arValues.Add(modiPDV.RetornaZero(dt.Rows(rw)("AliqISSQN")))

                        ' The item's surcharge, discount and freight are saved as text with group
                        ' separators. The totals after the loop are summed from these saved
                        ' values, not from the loop variables.
                        arFields.Add("AcrescimoValor")
                        arValues.Add(Format(ValorAcrescimoItem, "###,##0.00"))
                        arFields.Add("DescontoValor")
                        arValues.Add(Format(ValorDiferencaDescontoPorcentagem, "###,##0.00"))
                        arFields.Add("ValorFrete")
                        arValues.Add(Format(ValorFreteItem, "###,##0.00"))

                        ValorTotalTributosFederal = 0
                        PercentualValorTotalTributosFederal = 0

                        ' Origins 1, 2, 6 and 7 use the product's import federal rate for the
                        ' tax-transparency amount.
                        If dt.Rows(rw)("Origem") = 1 Or dt.Rows(rw)("Origem") = 2 Or dt.Rows(rw)("Origem") = 6 Or dt.Rows(rw)("Origem") = 7 Then
                            PercentualValorTotalTributosFederal = dt.Rows(rw)("AliquotaFederalImportacao")
                        Else
                            PercentualValorTotalTributosFederal = dt.Rows(rw)("AliquotaFederal")
                        End If

                        ' Tax-transparency amounts are taken on the taxable value. Example:
                        ' 180.00 at 13.45% gives 24.21.
                        ValorTotalTributosFederal = Format((ValorTotal * PercentualValorTotalTributosFederal) / 100, "0.00")
                        arFields.Add("ValorTotalTributosFederal")
                        arValues.Add(ValorTotalTributosFederal)
                        arFields.Add("AliquotaTotalTributosFederal")
                        arValues.Add(PercentualValorTotalTributosFederal)

                        ' State and municipal amounts use the same taxable value. Example: 180.00
                        ' at 4.00% and 2.00% gives 7.20 and 3.60.
                        arFields.Add("ValorTotalTributosEstadual")
                        arValues.Add(Format((ValorTotal * dt.Rows(rw)("AliquotaEstadual")) / 100, "0.00"))
                        arFields.Add("AliquotaTotalTributosEstadual")
                        arValues.Add(dt.Rows(rw)("AliquotaEstadual"))

                        arFields.Add("ValorTotalTributosMunicipal")
                        arValues.Add(Format((ValorTotal * dt.Rows(rw)("AliquotaMunicipal")) / 100, "0.00"))
                        arFields.Add("AliquotaTotalTributosMunicipal")
                        arValues.Add(dt.Rows(rw)("AliquotaMunicipal"))

                        ' The rule's codes and presumed-credit percentage are saved as the matched
                        ' rule gave them, or as blank and 0 when no rule matched.
                        arFields.Add("CodigoCreditoPresumido")
                        arValues.Add(CodigoCreditoPresumido)
                        arFields.Add("PercentualCreditoPresumido")
                        arValues.Add(PercentualCreditoPresumido)

                        arFields.Add("CodigoBeneficioFiscalReducaoBaseCalculo")
                        arValues.Add(CodigoBeneficioFiscalReducaoBaseCalculo)

                        ' Each item is saved as soon as it is computed, so an error on a later
                        ' item leaves the earlier ones updated.
                        Mensagem = modiDB.GravaDados("TAB_PreVendaItens", True, dt.Rows(rw)("Cod"), "", False, arFields, arValues, "Cod", False, False, "", Nothing)
                        ' The message from GravaDados is returned as it is; it already starts with
                        ' "Erro: ", which is what this test looks for.
                        If InStr(Mensagem, "Erro: ") <> 0 Then
                            CalculaImpostos = Mensagem
                            Exit Function
                        End If

                    Catch ex As Exception
                        CalculaImpostos = "Erro: Ao Calcular ICM: " & ex.Message
                        Exit Function
                    End Try
                Next
            End If
        End If

        ' Cleared so that the sale update below writes only the total fields.
        arFields.Clear()
        arValues.Clear()

        'Loop para totalizar os impostos
        SQL = " Select Sum(isNull(ValorICM,0)) as ValorICM, "
        SQL += " Sum(isNull(ValorBase,0)) as ValorBase, "
        SQL += " Sum(isNull(ValorIsentoICM,0)) as ValorIsentoICM, "
        SQL += " Sum(isNull(ValorOutrasICM,0)) as ValorOutrasICM, "
        ' Grouping by PercentualAliquotaICM gives one row per saved item rate. Items with a null
        ' rate fall into one group, which ISNULL shows as 0.
        SQL += " Isnull(PercentualAliquotaICM,0) as PercentualAliquotaICM, "
        SQL += " Sum(isNull(ValorISSQN,0)) as ValorISSQN, "
        SQL += " Sum(isNull(DescontoValor,0)) as DescontoValor, "
        SQL += " Sum(isNull(AcrescimoValor,0)) as AcrescimoValor "
        ' The totals are read back from TAB_PreVendaItens, so they also include items the inner
        ' join left out of the loop, with whatever values those rows hold.
        SQL += " From TAB_PreVendaItens where CodPreVenda = " & CodPreVenda
        SQL += " group by PercentualAliquotaICM "
        SQL += " order by PercentualAliquotaICM "

        Dim ValorBaseIcm As Decimal = 0
        Dim ValorICMIsento As Decimal = 0
        Dim ValorICMOutras As Decimal = 0
        Dim DescontoValor As Decimal = 0
        Dim AcrescimoValor As Decimal = 0
        ' The connection is opened directly instead of through GeraTabela, so the grouped rows can
        ' be read one at a time.
        Dim SQLCONN As New SqlClient.SqlConnection(modiDB.StrSql)

        SQLCONN.Open()
        Dim SQLCMD As SqlClient.SqlCommand
        SQLCMD = New SqlClient.SqlCommand(SQL, SQLCONN)
        Try
            ' CommandBehavior.CloseConnection closes the connection as soon as the reader is
            ' closed, which happens at the explicit Close and again at the end of Using.
            Using DR_ As SqlClient.SqlDataReader = SQLCMD.ExecuteReader(CommandBehavior.CloseConnection)
                Do While DR_.Read
                    ' The sums are read without RetornaZero. SUM over ISNULL values yields a
                    ' number for every group that has rows, so none of them is DBNull.
                    DescontoValor += DR_("DescontoValor")
                    AcrescimoValor += DR_("AcrescimoValor")
                    ValorISSQNTotal += DR_("ValorISSQN")
                    ' ICMS is rounded to cents per rate group before being added up.
                    ValorTotalICM += Format(modiPDV.RetornaZero(DR_("ValorICM")), "###,##0.00")
                    ' The ICMS base is counted only for groups with a positive rate. Exempt
                    ' and "outras" amounts are always added.
                    If modiPDV.RetornaZero(DR_("PercentualAliquotaICM")) > 0 Then
                        ValorICMIsento += DR_("ValorIsentoICM")
                        ValorICMOutras += DR_("ValorOutrasICM")
                        ValorBaseIcm += DR_("ValorBase")
                    Else
                        ValorICMIsento += DR_("ValorIsentoICM")
                        ValorICMOutras += DR_("ValorOutrasICM")
                    End If
                Loop
                DR_.Close()
                SQLCONN.Close()
            End Using
        Catch ex As Exception
            ' On a read failure the connection is disposed and the call returns an error. All
            ' items were already saved by then, but the sale totals stay unwritten.
            SQLCONN.Dispose()
            CalculaImpostos = "Erro: Ao acessar os itens da nota (ModEstoque_L2919): " & ex.Message
            Exit Function
        End Try
        ' The sale totals are sums over the saved items, so they agree with the item rows even
        ' when per-item rounding left remainders.
        arFields.Add("ValorBaseIcm")
        arValues.Add(Format(ValorBaseIcm, "###,##0.00"))
        arFields.Add("ValorICMIsento")
        arValues.Add(Format(ValorICMIsento, "###,##0.00"))
        arFields.Add("ValorICMOutras")
        arValues.Add(Format(ValorICMOutras, "###,##0.00"))
        arFields.Add("ValorICM")
        arValues.Add(Format(ValorTotalICM, "###,##0.00"))
        arFields.Add("DescontoValor")
        arValues.Add(Format(DescontoValor, "###,##0.00"))
        arFields.Add("DescontoValorGeral")
        ' DescontoValorGeral keeps the general discount as passed in. DescontoValor holds the
        ' sum of the item discounts saved above, promotion and item discounts included.
        arValues.Add(Format(ValorDesconto, "###,##0.00"))
        ' DescontoPercentual and AcrescimoPercentual are always written as 0 by this method.
        arFields.Add("DescontoPercentual")
        arValues.Add(0)
        arFields.Add("AcrescimoValor")
        arValues.Add(Format(AcrescimoValor, "###,##0.00"))
        arFields.Add("AcrescimoPercentual")
        arValues.Add(0)
        arFields.Add("ValorISSQN")
        arValues.Add(Format(ValorISSQNTotal, "###,##0.00"))
        arFields.Add("ValorTotalProdutos")
        ' The sale's ValorTotalProdutos field receives merchandise only. The local
        ' ValorTotalProdutos also includes services.
        arValues.Add(Format(ValorTotalMercadorias, "###,##0.00"))
        arFields.Add("ValorTotalServicos")
        arValues.Add(Format(ValorTotalServicos, "###,##0.00"))
        ' Example: items 300.00 + surcharges 10.00 - discounts 25.00 + freight 15.00 gives
        ' 300.00.
        Dim ValorContabil As Decimal = ValorTotalProdutos + AcrescimoValor - DescontoValor + ValorFrete
        ' ValorContabil combines the gross total of all items, services included, with the summed
        ' saved surcharges and discounts and the freight passed in.
        arFields.Add("ValorContabil")
        arValues.Add(Format(ValorContabil, "###,##0.00"))
        ' The sale row is updated by its Cod. A failure here comes after every item was already
        ' saved.
        Mensagem = modiDB.GravaDados("TAB_PreVenda", True, CodPreVenda, "", False, arFields, arValues, "Cod", False, False, "", Nothing)
        If InStr(Mensagem, "Erro: ") <> 0 Then
            CalculaImpostos = Mensagem
            Exit Function
        End If
        ' An empty string tells the caller that every item and the totals were saved.
        CalculaImpostos = ""
    End Function


End Class
