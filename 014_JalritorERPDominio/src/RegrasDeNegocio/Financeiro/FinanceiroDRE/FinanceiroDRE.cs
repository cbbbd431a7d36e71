/*
 * Builds the DRE result for the definition in CodDre. It first assembles Union All SQL over notes,
 * titles, card fees, bank/cash entries, cost of goods, and optionally agro activities, one
 * statement per regime. Gerar runs each regime's statement, then folds the rows into a DataTable
 * of DRE items and the plan accounts under them. Callers set the public fields (companies,
 * dd/mm/yyyy dates, grouping, cost-center SQL fragments) and then call Gerar, which returns either
 * an error string or the table. Gerar calls MontaPeriodos before anything else, because the period
 * list sizes every value vector and the P0..Pn columns. The item totals are then adjusted by
 * item-to-item formulas, optionally stripped of zero rows, and expressed as percentages of a base
 * item.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Collections;
using System.Data;
using Evvavex.Util;
using System.Text;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE
{
    /// <summary>
    /// Holds the report parameters in public fields; _vetorPeriodo, _sql and the cached
    /// configuration flag keep their values between calls on the same instance.
    /// </summary>
    public class FinanceiroDRE
    {
        /// <summary>
        /// Key of the DRE definition, concatenated into every query over TAB_FinanceiroDreItens and
        /// TAB_FinanceiroDreContas, so it selects both the items and the accounts that are
        /// evaluated.
        /// </summary>
        public int CodDre;
        /// <summary>
        /// Single company code; when above zero it leads the company IN list, and Gerar refuses to
        /// run when it is zero and VetEmpresas is empty.
        /// </summary>
        public int CodEmpresas;
        /// <summary>
        /// Additional company codes, appended to the IN list after CodEmpresas in list order
        /// through ToString.
        /// </summary>
        public ArrayList VetEmpresas = new ArrayList();
        public int CodPlanos;
        /// <summary>
        /// Periodo yields only the overall Valor column; PorMes and PorAno make Gerar add a
        /// P/PercentualP column pair for each entry of _vetorPeriodo, capped at 12 months or 5
        /// years.
        /// </summary>
        public Enumerados.TipoAgrupamentoDRE Agrupamento = Enumerados.TipoAgrupamentoDRE.Periodo;
        /// <summary>
        /// Raw SQL condition appended verbatim after WHERE conditions, so it must be empty or start
        /// with And. It lands where alias cc names TAB_NotasCentrosCusto,
        /// TAB_FinanceiroTitulosCentrosCusto, TAB_FinanceiroBancosCaixaCentrosCusto or, for the CMV
        /// group limit, TAB_ProdutosGrupos, so it has to be valid against each of them. A null
        /// value concatenates as nothing.
        /// </summary>
        public string FiltroCentroCustoSQL;
        /// <summary>
        /// Condition appended to the agro activities query; when it is non-empty the query also
        /// joins TAB_SubCentrosCusto as subcc, so the fragment may refer to that alias.
        /// </summary>
        public string FiltroCentroCustoSQLAtividadesAgro;
        public string DescricaoCentrosCusto;
        /// <summary>
        /// When false, Gerar removes every result row whose Valor is zero after all totals and
        /// formulas have been applied.
        /// </summary>
        public bool MostrarContasZeradas = false;
        /// <summary>
        /// Start and end dates are inserted as text into convert(DateTime, ..., 103), which reads
        /// dd/mm/yyyy, and are also parsed by ConversorHelper.Date in MontaPeriodos; Gerar rejects
        /// blank values.
        /// </summary>
        public string DataInicial;
        /// <summary>
        /// Inclusive upper bound (&lt;=) for note, title, bank, cash-flow and activity finalization
        /// dates.
        /// </summary>
        public string DataFinal;
        public int Pagina;
        public string ModoImpressao = "PDF";
        public System.Web.UI.UpdatePanel UpdatePanel;
        /// <summary>
        /// Period keys built by MontaPeriodos, yyyyMM for PorMes and yyyy for PorAno; its count
        /// sizes the value vectors and P columns, and its strings are cut with Substring to build
        /// Compute filters.
        /// </summary>
        ArrayList _vetorPeriodo = new ArrayList();
        DataBaseEntities _db = null;
        /// <summary>
        /// Scratch SQL text shared by Gerar and both Monta methods, each of which overwrites it, so
        /// its content only reflects the most recent query built.
        /// </summary>
        string _sql = string.Empty;
        string _newLine = Environment.NewLine;
        bool _usarControleValorComercial = false;
        /// <summary>
        /// Lazily reads the configuration flag but caches only a true result: while the
        /// configuration is off, each get queries ConfGeral again, and false assigned through the
        /// setter is replaced on the next get if the configuration is on.
        /// </summary>
        public bool UsarControleValorComercial
        {
            get
            {
                if (!_usarControleValorComercial)
                    _usarControleValorComercial = _db.ConfGeral.UsarControleValorComercial.Bool();
                return _usarControleValorComercial;
            }
            set
            {
                _usarControleValorComercial = value;
            }
        }

        /// <summary>
        /// Construtor
        /// </summary>
        /// <param name="db"></param>
        public FinanceiroDRE(DataBaseEntities db)
        {
            // Without a supplied context a new DataBaseEntities is created, so the calculator can
            // also run on its own connection.
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Método responsável por montar o SQL de busca do regime de competencia
        /// </summary>
        /// <returns></returns>
        public string MontaSQLFinanceiroCompetencia()
        {
            // Company IN list shared by every branch of the statement; Gerar validates beforehand
            // that at least one company is given, so in that path it is never empty.
            string _filtroEmpresas = string.Empty;

            if (CodEmpresas > 0)
                _filtroEmpresas = CodEmpresas.ToString();

            if (VetEmpresas.Count > 0)
            {
                for (int i = 0; i <= (VetEmpresas.Count - 1); i++)
                {
                    // The separator is added before an item only once the text is non-empty, so no
                    // leading comma appears even when CodEmpresas is zero.
                    if (_filtroEmpresas != "")
                        _filtroEmpresas += ", ";

                    _filtroEmpresas += VetEmpresas[i]?.ToString();
                }
            }
            // Example: CodEmpresas 3 and VetEmpresas [5, 7] give "3, 5, 7", wrapped here into "(3,
            // 5, 7)".
            if (_filtroEmpresas != "")
                _filtroEmpresas = "(" + _filtroEmpresas + ")";

            // Every Union All branch returns the same eleven columns in the same order: Conta,
            // five value columns (one per TipoCusto), Ano, Mes, Entradas, Saidas and TipoDespesa;
            // Gerar's Compute calls address them by these names. This first branch sums the notes'
            // cost-center shares per plan account and emission date, repeating the sum in all five
            // value columns so any TipoCusto reads the same figure.
            _sql = "  Select isnull(ct.Conta,'') as Conta, " + _newLine;
            _sql += " sum(cc.Valor) as Valor, " + _newLine;
            _sql += " sum(cc.Valor) as ValorCustoMedio, " + _newLine;
            _sql += " sum(cc.Valor) as ValorCustoReposicao, " + _newLine;
            _sql += " sum(cc.Valor) as ValorComercial, " + _newLine;
            _sql += " sum(cc.Valor) as ValorMedioComercial, " + _newLine;
            _sql += " YEAR(nt.DataEmissao) as Ano, " + _newLine;
            _sql += " MONTH(nt.DataEmissao) as Mes, " + _newLine;
            // Entradas and Saidas stay zero because Valor already carries the amount; Gerar only
            // derives Valor from them when Valor is zero.
            _sql += " 0.0 as Entradas, " + _newLine;
            _sql += " 0.0 as Saidas, " + _newLine;
            _sql += " 0 as TipoDespesa " + _newLine;
            _sql += " From TAB_Notas nt " + _newLine;
            _sql += " Inner Join TAB_NotasCentrosCusto cc on cc.CodNotas = nt.Cod " + _newLine;
            _sql += " Inner Join TAB_NaturezaOperacao op on nt.CodNaturezaOperacao = op.Cod " + _newLine;
            _sql += " Inner Join TAB_ContabilidadePlanoContas ct on nt.CodPlanoContas = ct.Cod " + _newLine;
            // Only notes with Situacao 'N' and a non-blank account are taken; the date bounds use
            // SQL Server style 103 on the escaped text.
            _sql += " Where nt.Situacao = 'N' " + _newLine;
            _sql += " And nt.DataEmissao >= convert(DateTime,'" + EscapaTexto(DataInicial) + "',103) " + _newLine;
            _sql += " And nt.DataEmissao <= convert(DateTime,'" + EscapaTexto(DataFinal) + "',103) " + _newLine;
            _sql += " And nt.CodEmpresas in " + _filtroEmpresas + _newLine;
            _sql += " And  isnull(ct.Conta,'') <> '' " + _newLine;
            _sql += FiltroCentroCustoSQL;
            // Grouping by the full emission date rather than by month returns several rows per
            // account and month; Gerar adds them back together through Compute.
            _sql += " Group by isnull(ct.Conta,''), nt.DataEmissao " + _newLine;

            // Titles branch: the outer Select reshapes the grouped titles, sending amounts of Tipo
            // 'R' to Entradas and 'P' to Saidas while every value column stays 0.0, so Gerar
            // computes Valor from them according to TipoDespesa.
            _sql += " Union All " + _newLine;
            _sql += " Select Conta, " + _newLine;

            _sql += " 0.0 as Valor, " + _newLine;
            _sql += " 0.0 as ValorCustoMedio, " + _newLine;
            _sql += " 0.0 as ValorCustoReposicao, " + _newLine;
            _sql += " 0.0 as ValorComercial, " + _newLine;
            _sql += " 0.0 as ValorMedioComercial, " + _newLine;

            // The plan is the left side of the join, so accounts without titles in range still
            // produce a row with null Ano, Mes and amount, which isnull turns into 0.
            _sql += " isnull(Ano, 0) as Ano, " + _newLine;
            _sql += " isnull(Mes, 0) as Mes, " + _newLine;
            _sql += " isnull(Case Tipo When 'R' Then Valor Else 0 End,0) Entradas, " + _newLine;
            _sql += " isnull(Case Tipo When 'P' Then Valor Else 0 End,0) Saidas, " + _newLine;
            _sql += " TipoDespesa " + _newLine;
            // Cost-center shares are converted to Decimal(12,2) before summing.
            _sql += " From (Select Sum(Convert(Decimal(12,2), cc.Valor)) as Valor, " + _newLine;
            _sql += " 	   isnull(ct.conta,'') as Conta, " + _newLine;
            _sql += " 	   tit.Tipo, " + _newLine;
            _sql += " 	   YEAR(tit.DataEmissao) as Ano, " + _newLine;
            _sql += " 	   MONTH(tit.DataEmissao) as Mes, " + _newLine;
            _sql += " 	   isnull(ct.TipoDespesa, 0) as TipoDespesa " + _newLine;
            _sql += " 	   From TAB_ContabilidadePlanoContas ct" + _newLine;
            _sql += " 	   Left Outer Join TAB_FinanceiroTitulos tit on tit.CodPlanoContas = ct.Cod And tit.CodEmpresas in " + _filtroEmpresas + _newLine;
            // Only titles with no linked note (CodNotas null or 0) enter this branch; note amounts
            // come from the first branch.
            _sql += " 																				    And isnull(tit.CodNotas,0) = 0 " + _newLine;
            _sql += " 																				    And tit.DataEmissao >= convert(DateTime,'" + EscapaTexto(DataInicial) + "',103) " + _newLine;
            _sql += " 																				    And tit.DataEmissao <= convert(DateTime,'" + EscapaTexto(DataFinal) + "',103) " + _newLine;
            _sql += "       Left Outer Join TAB_FinanceiroTitulosCentrosCusto cc on cc.CodFinanceiroTitulos = tit.cod " + _newLine;
            _sql += " 	   Where isnull(ct.Conta,'') <> '' " + _newLine;
            _sql += FiltroCentroCustoSQL;
            // Accounts with TipoDespesa 2 are excluded here and in the other financial branches.
            _sql += "  	   And isnull(ct.TipoDespesa,0) <> 2 " + _newLine;
            // A title with a renegotiation code is dropped only when a renegotiation-titles row of
            // tipo 'D' points at it; rows without a title have a null code and pass this test.
            _sql += "       And Not ( isnull(tit.CodFinanceiroTitulosRenegociacao, 0) > 0 " + _newLine;
            _sql += "                 AND Exists (  " + _newLine;
            _sql += "                      Select isnull(titRen.Tipo, '') " + _newLine;
            _sql += "                      From TAB_FinanceiroTitulosRenegociacaoTitulos as titRen " + _newLine;
            _sql += "                      Where titRen.CodFinanceiroTitulos = tit.Cod " + _newLine;
            _sql += "                      And Isnull(titRen.tipo, '') = 'D'  ) " + _newLine;
            _sql += "                ) " + _newLine;
            _sql += " 	   Group By ct.Conta, ct.Cod, tit.Tipo, tit.DataEmissao, ct.TipoDespesa " + _newLine;
            _sql += " ) as Titulos " + _newLine;

            // Taxa Cartão de Crédito
            _sql += " Union All " + _newLine;
            // Card-fee branch: for titles of Tipo 'R' with ValorTaxaCartao above zero and
            // MetodoControleTaxaCartoes 0 or null, the fee is reported as Saidas on the account in
            // CodPlanoContasTaxaCartao.
            _sql += " Select Conta, " + _newLine;

            _sql += " 0.0 as Valor, " + _newLine;
            _sql += " 0.0 as ValorCustoMedio, " + _newLine;
            _sql += " 0.0 as ValorCustoReposicao, " + _newLine;
            _sql += " 0.0 as ValorComercial, " + _newLine;
            _sql += " 0.0 as ValorMedioComercial, " + _newLine;

            _sql += " isnull(Ano, 0) as Ano, " + _newLine;
            _sql += " isnull(Mes, 0) as Mes, " + _newLine;
            _sql += " 0 as Entradas, " + _newLine;
            _sql += " isnull(Valor, 0) as Saidas, " + _newLine;
            _sql += " TipoDespesa " + _newLine;
            _sql += " From (Select " + _newLine;
            // The fee is apportioned by each cost-center share of the title: with fee 30, title
            // value 1000 and a share of 250, 250 * 100 / 1000 = 25 and 30 * 25 / 100 = 7.5.
            _sql += "       Sum(tit.ValorTaxaCartao * (cc.Valor * 100 / tit.Valor) / 100) as Valor, " + _newLine;
            _sql += " 	   isnull(ct.conta,'') as Conta, " + _newLine;
            _sql += " 	   tit.Tipo, " + _newLine;
            _sql += " 	   YEAR(tit.DataEmissao) as Ano, " + _newLine;
            _sql += " 	   MONTH(tit.DataEmissao) as Mes, " + _newLine;
            _sql += " 	   isnull(ct.TipoDespesa, 0) as TipoDespesa " + _newLine;
            _sql += " 	   From TAB_ContabilidadePlanoContas ct" + _newLine;
            _sql += " 	   Left Outer Join TAB_FinanceiroTitulos tit on tit.CodPlanoContasTaxaCartao = ct.Cod ";
            _sql += "                        And tit.CodEmpresas in " + _filtroEmpresas + _newLine;
            _sql += " 					   And tit.DataEmissao >= convert(DateTime,'" + EscapaTexto(DataInicial) + "',103) " + _newLine;
            _sql += " 					   And tit.DataEmissao <= convert(DateTime,'" + EscapaTexto(DataFinal) + "',103) " + _newLine;
            _sql += "       Left Outer Join TAB_FinanceiroTitulosCentrosCusto cc on cc.CodFinanceiroTitulos = tit.cod " + _newLine;
            _sql += " 	   Where isnull(ct.Conta,'') <> '' " + _newLine;
            _sql += FiltroCentroCustoSQL;
            _sql += "  	   And isnull(ct.TipoDespesa,0) <> 2 " + _newLine;
            // Testing tit.Tipo in WHERE discards plan rows that found no title, so unlike the
            // titles branch this one returns no zero rows for idle accounts.
            _sql += "  	   And tit.Tipo = 'R' " + _newLine;
            _sql += "       And tit.ValorTaxaCartao > 0 " + _newLine;
            _sql += "       And isnull(tit.MetodoControleTaxaCartoes, 0) = 0 " + _newLine;
            _sql += " 	   Group By ct.Conta, ct.Cod, tit.Tipo, tit.DataEmissao, ct.TipoDespesa " + _newLine;
            _sql += " ) as Titulos " + _newLine;

            _sql += " Union All " + _newLine;
            // Bank/cash branch: entries with Tipo 0 go to Entradas and Tipo 1 to Saidas, again
            // leaving the value columns at zero for Gerar to derive Valor.
            _sql += " Select Conta, " + _newLine;

            _sql += " 0.0 as Valor, " + _newLine;
            _sql += " 0.0 as ValorCustoMedio, " + _newLine;
            _sql += " 0.0 as ValorCustoReposicao, " + _newLine;
            _sql += " 0.0 as ValorComercial, " + _newLine;
            _sql += " 0.0 as ValorMedioComercial, " + _newLine;

            _sql += " isnull(Ano, 0) as Ano, " + _newLine;
            _sql += " isnull(Mes, 0) as Mes, " + _newLine;
            _sql += " isnull(Case Tipo When 0 Then Valor Else 0 End,0) Entradas, " + _newLine;
            _sql += " isnull(Case Tipo When 1 Then Valor Else 0 End,0) Saidas, " + _newLine;
            _sql += " TipoDespesa " + _newLine;
            _sql += " From (Select Sum(Convert(Decimal(12,2), cc.Valor)) As Valor, " + _newLine;
            _sql += " 	   isnull(ct.Conta,'') as Conta, " + _newLine;
            _sql += " 	   bc.Tipo, " + _newLine;
            _sql += " 	   YEAR(bc.Data) as Ano, " + _newLine;
            _sql += " 	   MONTH(bc.Data) as Mes, " + _newLine;
            _sql += " 	   isnull(ct.TipoDespesa, 0) as TipoDespesa " + _newLine;
            _sql += " 	   From TAB_ContabilidadePlanoContas ct " + _newLine;
            // Only entries not tied to a title payment, or tied to one but flagged
            // ValorAdicionalBaixaTitulos = 1, are taken, and entries linked to a note are skipped.
            // These conditions sit in the join, so accounts without matching entries still return
            // a zero row.
            _sql += " 	   Left Outer Join TAB_FinanceiroBancosCaixa bc on ct.Cod = bc.CodPlanoContas And (isnull(bc.CodFinanceiroTitulosPagamentos,0) = 0 Or " + _newLine;
            _sql += "                                                                                      (isnull(bc.CodFinanceiroTitulosPagamentos,0) <> 0 And " + _newLine;
            _sql += "                                                                                       isnull(bc.ValorAdicionalBaixaTitulos,0) = 1)) " + _newLine;
            _sql += " 								      And bc.Data >= convert(DateTime,'" + EscapaTexto(DataInicial) + "',103) " + _newLine;
            _sql += " 								      And bc.Data <= convert(DateTime,'" + EscapaTexto(DataFinal) + "',103) " + _newLine;
            _sql += " 								      And bc.CodEmpresas in " + _filtroEmpresas + _newLine;
            _sql += " 								      And isnull(bc.CodNotas,0) = 0 " + _newLine;

            _sql += "       Left Outer Join TAB_FinanceiroBancosCaixaCentrosCusto cc on cc.CodFinanceiroBancosCaixa = bc.Cod ";
            _sql += " 	   Where isnull(ct.Conta,'') <> '' " + _newLine;
            _sql += FiltroCentroCustoSQL;
            _sql += " 	   And isnull(ct.TipoDespesa,0) <> 2 " + _newLine;
            _sql += " 	   Group By ct.Conta, ct.Cod, bc.Tipo, bc.Data, ct.TipoDespesa " + _newLine;
            _sql += " ) as BancosCaixa " + _newLine;

            // The CMV layout depends on two DRE settings read here. ContasCmv chooses between a
            // single 'CMV' total and per-account 'CMV-<conta>' rows. The other setting decides
            // whether products are also limited to groups that match the cost-center filter.
            bool _contasCMVZeradas = false;
            bool _agruparCMVCentroCusto = false;

            _contasCMVZeradas = ContasCmv();
            _agruparCMVCentroCusto = VerificaCMVControlaCentrosCustosGruposProdutos(CodDre);

            // Branch taken when ContasCmv is false: a 'CMV' total from sales notes plus a negated
            // 'CMV' total from return entry notes. Gerar later reads only the Conta = 'CMV' rows,
            // for items whose description contains CMV.
            if (!_contasCMVZeradas)
            {
                _sql += " Union All " + _newLine;
                _sql += " Select 'CMV' as Conta, " + _newLine;
                // Cost of goods per note item is unit cost times QuantidadeLiquida, summed per
                // emission date. Each cost basis gets its own column: ValorCusto, ValorCustoMedio,
                // and the product's CustoCotacaoLiquido for the replacement cost.
                _sql += " Sum(isnull(it.ValorCusto,0) * isnull(it.QuantidadeLiquida,0)) as Valor, " + _newLine;
                _sql += " Sum(isnull(it.ValorCustoMedio,0) * isnull(it.QuantidadeLiquida,0)) as ValorCustoMedio, " + _newLine;
                _sql += " Sum(isnull(prod.CustoCotacaoLiquido,0) * isnull(it.QuantidadeLiquida,0)) as ValorCustoReposicao, " + _newLine;

                // The commercial columns are filled only when UsarControleValorComercial is on;
                // otherwise they are 0.0, so items using those cost types get no CMV from this
                // branch.
                if (UsarControleValorComercial)
                {
                    _sql += " Sum(isnull(it.ValorComercial,0) * isnull(it.QuantidadeLiquida,0)) as ValorComercial, " + _newLine;
                    _sql += " Sum(isnull(it.ValorMedioComercial,0) * isnull(it.QuantidadeLiquida,0)) as ValorMedioComercial, " + _newLine;
                }
                else
                {
                    _sql += " 0.0 as ValorComercial, " + _newLine;
                    _sql += " 0.0 as ValorMedioComercial, " + _newLine;
                }
                _sql += " YEAR(nt.DataEmissao) as Ano, " + _newLine;
                _sql += " MONTH(nt.DataEmissao) as Mes, " + _newLine;
                _sql += " 0.0 as Entradas, " + _newLine;
                _sql += " 0.0 as Saidas, " + _newLine;
                _sql += " 0 as TipoDespesa " + _newLine;
                _sql += " From TAB_Notas nt " + _newLine;
                _sql += " Inner Join TAB_NotasItens it on it.CodNotas = nt.Cod " + _newLine;
                _sql += " Inner Join TAB_Produtos prod on prod.Cod = it.CodProdutos " + _newLine;
                _sql += " Inner Join TAB_NaturezaOperacao op on nt.CodNaturezaOperacao = op.Cod " + _newLine;

                _sql += " Where nt.Situacao = 'N' " + _newLine;
                // Only notes whose operation is flagged VendaMercadorias, and products whose group
                // Familia is not '09', enter the sales CMV.
                _sql += " And op.VendaMercadorias = 1 " + _newLine;
                _sql += " And nt.DataEmissao >= convert(DateTime,'" + EscapaTexto(DataInicial) + "',103) " + _newLine;
                _sql += " And nt.DataEmissao <= convert(DateTime,'" + EscapaTexto(DataFinal) + "',103) " + _newLine;
                _sql += " And nt.CodEmpresas in " + _filtroEmpresas + _newLine;
                _sql += " And it.CodProdutos in (Select Cod From TAB_Produtos Where CodProdutosGrupos in (Select Cod From TAB_ProdutosGrupos Where Familia <> '09')) " + _newLine;

                // With a cost-center filter, a note counts when any of its cost-center rows
                // matches, and then all of its items are included rather than a share of them.
                if (FiltroCentroCustoSQL.String() != string.Empty)
                {
                    _sql += " And Exists (" + _newLine;
                    _sql += "      Select 1 From TAB_NotasCentrosCusto cc  " + _newLine;
                    _sql += "          Where cc.CodNotas = nt.Cod " + _newLine;
                    _sql += FiltroCentroCustoSQL;
                    _sql += "   ) ";
                }

                // Não agrupar cmv dos produtos que compoe os grupos pelos centros de custos
                if (_agruparCMVCentroCusto && !string.IsNullOrWhiteSpace(FiltroCentroCustoSQL))
                    _sql += " And Exists (Select 1 From TAB_Produtos Where Cod = it.CodProdutos And CodProdutosGrupos in (Select Cod From TAB_ProdutosGrupos cc Where 1= 1 " + FiltroCentroCustoSQL + " ))" + _newLine;

                // Grouped by date only, since Conta is the constant 'CMV'.
                _sql += " Group By nt.DataEmissao " + _newLine;

                // Returns branch: entry notes (TipoNotaFiscal.Entrada) whose operation has
                // DevolucaoNotaOrigem set, with every cost column negated by 0 - Sum. Summing both
                // branches nets returns off sales; for example, a sales cost of 1000 and a
                // returned cost of 150 give 850.
                _sql += " Union All " + _newLine;
                _sql += " Select 'CMV' as Conta, " + _newLine;
                _sql += " 0 - Sum(isnull(it.ValorCusto,0) * isnull(it.QuantidadeLiquida,0)) as Valor, " + _newLine;
                _sql += " 0 - Sum(isnull(it.ValorCustoMedio,0) * isnull(it.QuantidadeLiquida,0)) as ValorCustoMedio, " + _newLine;
                _sql += " 0 - Sum(isnull(prod.CustoCotacaoLiquido,0) * isnull(it.QuantidadeLiquida,0)) as ValorCustoReposicao, " + _newLine;

                if (UsarControleValorComercial)
                {
                    _sql += " 0 - Sum(isnull(it.ValorComercial,0) * isnull(it.QuantidadeLiquida,0)) as ValorComercial, " + _newLine;
                    _sql += " 0 - Sum(isnull(it.ValorMedioComercial,0) * isnull(it.QuantidadeLiquida,0)) as ValorMedioComercial, " + _newLine;
                }
                else
                {
                    _sql += " 0.0 as ValorComercial, " + _newLine;
                    _sql += " 0.0 as ValorMedioComercial, " + _newLine;
                }
                _sql += " YEAR(nt.DataEmissao) as Ano, " + _newLine;
                _sql += " MONTH(nt.DataEmissao) as Mes, " + _newLine;
                _sql += " 0.0 as Entradas, " + _newLine;
                _sql += " 0.0 as Saidas, " + _newLine;
                _sql += " 0 as TipoDespesa " + _newLine;
                _sql += " From TAB_Notas nt " + _newLine;
                _sql += " Inner Join TAB_NotasItens it on it.CodNotas = nt.Cod " + _newLine;
                _sql += " Inner Join TAB_Produtos prod on prod.Cod = it.CodProdutos " + _newLine;
                _sql += " Inner Join TAB_NaturezaOperacao op on nt.CodNaturezaOperacao = op.Cod " + _newLine;

                _sql += " Where nt.Situacao = 'N' " + _newLine;
                _sql += " And nt.Tipo  = " + (int)Enumerados.TipoNotaFiscal.Entrada + _newLine;
                _sql += " And op.DevolucaoNotaOrigem = 1 " + _newLine;
                _sql += " And nt.DataEmissao >= convert(DateTime,'" + EscapaTexto(DataInicial) + "',103) " + _newLine;
                _sql += " And nt.DataEmissao <= convert(DateTime,'" + EscapaTexto(DataFinal) + "',103) " + _newLine;
                _sql += " And nt.CodEmpresas in " + _filtroEmpresas + _newLine;
                _sql += " And it.CodProdutos in (Select Cod From TAB_Produtos Where CodProdutosGrupos in (Select Cod From TAB_ProdutosGrupos Where Familia <> '09')) " + _newLine;

                if (FiltroCentroCustoSQL.String() != string.Empty)
                {
                    _sql += " And Exists (" + _newLine;
                    _sql += "      Select 1 From TAB_NotasCentrosCusto cc  " + _newLine;
                    _sql += "          Where cc.CodNotas = nt.Cod " + _newLine;
                    _sql += FiltroCentroCustoSQL;
                    _sql += "   ) ";
                }

                // Não agrupar cmv dos produtos que compoe os grupos pelos centros de custos
                if (_agruparCMVCentroCusto && !string.IsNullOrWhiteSpace(FiltroCentroCustoSQL))
                    _sql += " And Exists (Select 1 From TAB_Produtos Where Cod = it.CodProdutos And CodProdutosGrupos in (Select Cod From TAB_ProdutosGrupos cc Where 1= 1 " + FiltroCentroCustoSQL + " ))" + _newLine;

                _sql += " Group By nt.DataEmissao " + _newLine;
            }
            else
            {
                // Branch taken when ContasCmv is true. There is no sales or returns condition, and
                // each row is labelled 'CMV-' plus the note's plan account, so Gerar can match CMV
                // accounts with Like 'CMV-<conta>%'.
                _sql += " Union All " + _newLine;
                _sql += " Select 'CMV-' + convert(varchar,ct.Conta) as Conta, " + _newLine;
                _sql += " Sum(isnull(it.ValorCusto,0) * isnull(it.QuantidadeLiquida,0)) as Valor, " + _newLine;
                _sql += " Sum(isnull(it.ValorCustoMedio,0) * isnull(it.QuantidadeLiquida,0)) as ValorCustoMedio, " + _newLine;
                _sql += " Sum(isnull(prod.CustoCotacaoLiquido,0) * isnull(it.QuantidadeLiquida,0)) as ValorCustoReposicao, " + _newLine;

                if (UsarControleValorComercial)
                {
                    _sql += " Sum(isnull(it.ValorComercial,0) * isnull(it.QuantidadeLiquida,0)) as ValorComercial, " + _newLine;
                    _sql += " Sum(isnull(it.ValorMedioComercial,0) * isnull(it.QuantidadeLiquida,0)) as ValorMedioComercial, " + _newLine;
                }
                else
                {
                    _sql += " 0.0 as ValorComercial, " + _newLine;
                    _sql += " 0.0 as ValorMedioComercial, " + _newLine;
                }
                _sql += " YEAR(nt.DataEmissao) as Ano, " + _newLine;
                _sql += " MONTH(nt.DataEmissao) as Mes, " + _newLine;
                _sql += " 0.0 as Entradas, " + _newLine;
                _sql += " 0.0 as Saidas, " + _newLine;
                _sql += " 0 as TipoDespesa " + _newLine;
                _sql += " From TAB_Notas nt " + _newLine;
                _sql += " Inner Join TAB_NotasItens it on it.CodNotas = nt.Cod " + _newLine;
                _sql += " Inner Join TAB_Produtos prod on prod.Cod = it.CodProdutos " + _newLine;
                _sql += " Inner Join TAB_NaturezaOperacao op on nt.CodNaturezaOperacao = op.Cod " + _newLine;
                _sql += " Inner Join TAB_ContabilidadePlanoContas ct on nt.CodPlanoContas = ct.Cod " + _newLine;

                _sql += " Where nt.Situacao = 'N' " + _newLine;
                _sql += " And nt.DataEmissao >= convert(DateTime,'" + EscapaTexto(DataInicial) + "',103) " + _newLine;
                _sql += " And nt.DataEmissao <= convert(DateTime,'" + EscapaTexto(DataFinal) + "',103) " + _newLine;
                _sql += " And nt.CodEmpresas in " + _filtroEmpresas + _newLine;
                _sql += " And it.CodProdutos in (Select Cod From TAB_Produtos Where CodProdutosGrupos in (Select Cod From TAB_ProdutosGrupos Where Familia <> '09')) " + _newLine;

                if (FiltroCentroCustoSQL.String() != string.Empty)
                {
                    _sql += " And Exists (" + _newLine;
                    _sql += "      Select 1 From TAB_NotasCentrosCusto cc  " + _newLine;
                    _sql += "          Where cc.CodNotas = nt.Cod " + _newLine;
                    _sql += FiltroCentroCustoSQL;
                    _sql += "   ) ";
                }

                // Não agrupar cmv dos produtos que compoe os grupos pelos centros de custos
                if (_agruparCMVCentroCusto && !string.IsNullOrWhiteSpace(FiltroCentroCustoSQL))
                    _sql += " And Exists (Select 1 From TAB_Produtos Where Cod = it.CodProdutos And CodProdutosGrupos in (Select Cod From TAB_ProdutosGrupos cc Where 1= 1 " + FiltroCentroCustoSQL + " ))" + _newLine;

                // Grouping also by ct.Conta keeps a separate row per account label and date.
                _sql += " Group By nt.DataEmissao, ct.Conta  " + _newLine;
            }

            // Appends the agro activities branch, or nothing when that module is not active.
            _sql += SQLAtividadesAgro(_filtroEmpresas);

            // Extra branch used only when the session's client code equals this fixed enum value.
            // It reads cash-flow rows with Status 0 or null, whose account comes from
            // CodPlanoContas or, when that is null, from dbo.fun_PegaContaTipoDoc over the
            // document type.
            if (_db.SessionUser.CodigoCliente == (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
            {
                _sql += " Union All " + _newLine;
                _sql += " Select isnull(ct.Conta,'') as Conta, " + _newLine;
                _sql += " Sum(isnull(f.Valor,0)) as Valor, " + _newLine;
                _sql += " Sum(isnull(f.Valor,0)) as ValorCustoMedio, " + _newLine;
                _sql += " Sum(isnull(f.Valor,0)) as ValorCustoReposicao, " + _newLine;
                _sql += " Sum(isnull(f.Valor,0)) as ValorComercial, " + _newLine;
                _sql += " Sum(isnull(f.Valor,0)) as ValorMedioComercial, " + _newLine;
                _sql += " YEAR(f.DataEmissao) as Ano, " + _newLine;
                _sql += " MONTH(f.DataEmissao) as Mes, " + _newLine;
                _sql += " 0.0 as Entradas, " + _newLine;
                _sql += " 0.0 as Saidas, " + _newLine;
                _sql += " 0 as TipoDespesa " + _newLine;
                _sql += " From TAB_FluxoCaixa f " + _newLine;
                _sql += " Inner Join TAB_ContabilidadePlanoContas ct on ct.Cod = isnull(f.CodPlanoContas, dbo.fun_PegaContaTipoDoc(f.CodFinanceiroTipoDocumentos)) " + _newLine;
                _sql += " Where 1 = 1 " + _newLine;
                _sql += " And f.DataEmissao >= convert(DateTime,'" + EscapaTexto(DataInicial) + "',103) " + _newLine;
                _sql += " And f.DataEmissao <= convert(DateTime,'" + EscapaTexto(DataFinal) + "',103) " + _newLine;
                _sql += " And f.CodEmpresas in " + _filtroEmpresas + _newLine;
                _sql += " And isnull(ct.Conta,'') <> '' " + _newLine;
                _sql += " And isnull(f.Status,0) = 0 " + _newLine;
                _sql += " Group By isnull(ct.Conta,''), f.DataEmissao " + _newLine;
            }
            // The same text also remains in _sql; Gerar passes the returned string straight to
            // GerarTabela.
            return _sql;
        }

        /// <summary>
        /// Método responsável por montar o SQL de busca do regime de caixa
        /// </summary>
        /// <returns></returns>
        public string MontaSQLFinanceiroCaixa()
        {
            // Same company IN list as in the competence builder.
            string _filtroEmpresas = string.Empty;

            if (CodEmpresas > 0)
                _filtroEmpresas = CodEmpresas.ToString();

            if (VetEmpresas.Count > 0)
            {
                for (int i = 0; i <= (VetEmpresas.Count - 1); i++)
                {
                    if (_filtroEmpresas != "")
                        _filtroEmpresas += ", ";

                    _filtroEmpresas += VetEmpresas[i]?.ToString();
                }
            }
            if (_filtroEmpresas != "")
                _filtroEmpresas = "(" + _filtroEmpresas + ")";

            // Cash-regime rows come from bank/cash entries with no condition on title payments or
            // notes, so every movement in range counts. Tipo 0 goes to Entradas and Tipo 1 to
            // Saidas, while Valor stays 0.0 for Gerar to derive. No notes, titles or CMV branch
            // exists here, so no CMV row comes from this statement.
            _sql = " Select Conta, " + _newLine;

            _sql += " 0.0 as Valor, " + _newLine;
            _sql += " 0.0 as ValorCustoMedio, " + _newLine;
            _sql += " 0.0 as ValorCustoReposicao, " + _newLine;
            _sql += " 0.0 as ValorComercial, " + _newLine;
            _sql += " 0.0 as ValorMedioComercial, " + _newLine;

            _sql += " isnull(Ano, 0) as Ano, " + _newLine;
            _sql += " isnull(Mes, 0) as Mes, " + _newLine;
            _sql += " isnull(Case Tipo When 0 Then Valor Else 0 End,0) Entradas, " + _newLine;
            _sql += " isnull(Case Tipo When 1 Then Valor Else 0 End,0) Saidas, " + _newLine;
            _sql += " TipoDespesa " + _newLine;
            _sql += " From (Select Sum(Convert(Decimal(12,2), cc.Valor)) As Valor, " + _newLine;
            _sql += " 	   isnull(ct.Conta,'') as Conta, " + _newLine;
            _sql += " 	   bc.Tipo, " + _newLine;
            _sql += " 	   YEAR(bc.Data) as Ano, " + _newLine;
            _sql += " 	   MONTH(bc.Data) as Mes, " + _newLine;
            _sql += " 	   isnull(ct.TipoDespesa, 0) as TipoDespesa " + _newLine;
            _sql += " 	   From TAB_ContabilidadePlanoContas ct " + _newLine;
            _sql += " 	   Left Outer Join TAB_FinanceiroBancosCaixa bc on ct.Cod = bc.CodPlanoContas " + _newLine;
            _sql += " 								      And bc.Data >= convert(DateTime,'" + EscapaTexto(DataInicial) + "',103) " + _newLine;
            _sql += " 								      And bc.Data <= convert(DateTime,'" + EscapaTexto(DataFinal) + "',103) " + _newLine;
            _sql += " 								      And bc.CodEmpresas in " + _filtroEmpresas + _newLine;
            _sql += "       Left Outer Join TAB_FinanceiroBancosCaixaCentrosCusto cc on cc.CodFinanceiroBancosCaixa = bc.Cod ";
            _sql += " 	   Where isnull(ct.Conta,'') <> '' " + _newLine;
            _sql += FiltroCentroCustoSQL;
            _sql += " 	   And isnull(ct.TipoDespesa,0) <> 2 " + _newLine;
            _sql += " 	   Group By ct.Conta, ct.Cod, bc.Tipo, bc.Data, ct.TipoDespesa " + _newLine;
            _sql += " ) as BancosCaixa " + _newLine;

            // Taxa Cartão de Crédito
            _sql += " Union All " + _newLine;
            // Card-fee branch built like the competence one: the fee is split by cost-center share
            // and reported as Saidas.
            _sql += " Select Conta, " + _newLine;

            _sql += " 0.0 as Valor, " + _newLine;
            _sql += " 0.0 as ValorCustoMedio, " + _newLine;
            _sql += " 0.0 as ValorCustoReposicao, " + _newLine;
            _sql += " 0.0 as ValorComercial, " + _newLine;
            _sql += " 0.0 as ValorMedioComercial, " + _newLine;

            _sql += " isnull(Ano, 0) as Ano, " + _newLine;
            _sql += " isnull(Mes, 0) as Mes, " + _newLine;
            _sql += " 0 as Entradas, " + _newLine;
            _sql += " Valor as Saidas, " + _newLine;
            _sql += " TipoDespesa " + _newLine;
            _sql += " From (Select " + _newLine;
            _sql += "       Sum(tit.ValorTaxaCartao * (cc.Valor * 100 / tit.Valor ) / 100) as Valor, " + _newLine;
            _sql += " 	   isnull(ct.conta,'') as Conta, " + _newLine;
            _sql += " 	   tit.Tipo, " + _newLine;
            _sql += " 	   YEAR(tit.DataEmissao) as Ano, " + _newLine;
            _sql += " 	   MONTH(tit.DataEmissao) as Mes, " + _newLine;
            _sql += " 	   isnull(ct.TipoDespesa, 0) as TipoDespesa " + _newLine;
            _sql += " 	   From TAB_ContabilidadePlanoContas ct" + _newLine;
            _sql += " 	   Left Outer Join TAB_FinanceiroTitulos tit on tit.CodPlanoContasTaxaCartao = ct.Cod ";
            _sql += "                        And tit.CodEmpresas in " + _filtroEmpresas + _newLine;
            _sql += " 					   And tit.DataEmissao >= convert(DateTime,'" + EscapaTexto(DataInicial) + "',103) " + _newLine;
            _sql += " 					   And tit.DataEmissao <= convert(DateTime,'" + EscapaTexto(DataFinal) + "',103) " + _newLine;
            _sql += "       Left Outer Join TAB_FinanceiroTitulosCentrosCusto cc on cc.CodFinanceiroTitulos = tit.cod " + _newLine;
            _sql += " 	   Where isnull(ct.Conta,'') <> '' " + _newLine;
            _sql += FiltroCentroCustoSQL;
            _sql += "  	   And isnull(ct.TipoDespesa,0) <> 2 " + _newLine;
            _sql += "  	   And tit.Tipo = 'R' " + _newLine;
            _sql += "       And tit.ValorTaxaCartao > 0 " + _newLine;
            _sql += "       And isnull(tit.MetodoControleTaxaCartoes, 0) = 0 " + _newLine;
            _sql += " 	   Group By ct.Conta, ct.Cod, tit.Tipo, tit.DataEmissao, ct.TipoDespesa " + _newLine;
            _sql += " ) as Titulos " + _newLine;

            // Agro activities are appended to the cash regime with the same SQL as in the
            // competence regime.
            _sql += SQLAtividadesAgro(_filtroEmpresas);

            return _sql;
        }

        /// <summary>
        /// Returns a Union All branch for agricultural activities, or an empty string when the
        /// activities module is not in the plan, so both builders can append it unconditionally.
        /// Each finished activity contributes Quantidade * ValorCusto of its inputs to its plan
        /// account, in the year and month of DataFinalizacao, repeated in all five value columns.
        /// </summary>
        string SQLAtividadesAgro(string filtroEmpresas)
        {
            if (!_db.ConfGeral.PlanoAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AgronegocioGestaoAtividades))
                return string.Empty;

            var sql = " Union All " + _newLine;
            sql += " Select  " + _newLine;
            sql += "     isnull(ct.Conta,'') as Conta, " + _newLine;
            sql += "     isnull(Sum(ins.Quantidade * ins.ValorCusto),0) as Valor, " + _newLine;
            sql += "     isnull(Sum(ins.Quantidade * ins.ValorCusto),0) as ValorCustoMedio, " + _newLine;
            sql += "     isnull(Sum(ins.Quantidade * ins.ValorCusto),0) as ValorCustoReposicao, " + _newLine;
            sql += "     isnull(Sum(ins.Quantidade * ins.ValorCusto),0) as ValorComercial, " + _newLine;
            sql += "     isnull(Sum(ins.Quantidade * ins.ValorCusto),0) as ValorMedioComercial, " + _newLine;
            sql += "     YEAR(ati.DataFinalizacao) as Ano, " + _newLine;
            sql += "     MONTH(ati.DataFinalizacao) as Mes, " + _newLine;
            sql += "     0.0 as Entradas, " + _newLine;
            sql += "     0.0 as Saidas, " + _newLine;
            sql += "     ct.TipoDespesa as TipoDespesa " + _newLine;
            sql += " From agro.TAB_Atividades ati " + _newLine;
            sql += " Inner Join agro.TAB_AtividadesInsumos ins on ati.cod = ins.CodAtividades " + _newLine;
            sql += " Inner Join agro.TAB_Empreendimentos emp on emp.Cod = ati.CodEmpreendimentos " + _newLine;
            sql += " Inner Join TAB_ContabilidadePlanoContas ct on ct.Cod = ati.CodPlanoContas " + _newLine;
            // The subcc join is added only together with a filter, which is expected to refer to
            // subcc.
            if (FiltroCentroCustoSQLAtividadesAgro.String() != string.Empty)
                sql += " Inner Join TAB_SubCentrosCusto subcc on emp.Cod = subcc.CodAgroEmpreendimentos " + _newLine;
            // Companies are matched on the input rows (ins.CodEmpresas), not on the activity.
            sql += " Where ins.CodEmpresas in " + filtroEmpresas + _newLine;
            sql += " 	And ati.DataFinalizacao >= convert(DateTime,'" + EscapaTexto(DataInicial) + "',103) " + _newLine;
            sql += " 	And ati.DataFinalizacao <= convert(DateTime,'" + EscapaTexto(DataFinal) + "',103) " + _newLine;
            sql += "    And isnull(ct.Conta,'') <> '' " + _newLine;
            sql += "  	And isnull(ct.TipoDespesa,0) <> 2 " + _newLine;
            sql += FiltroCentroCustoSQLAtividadesAgro;
            sql += " And ati.DataFinalizacao is not null " + _newLine;
            sql += " Group By " + _newLine;
            sql += "     isnull(ct.Conta,''), ati.DataFinalizacao, ct.TipoDespesa  " + _newLine;
            return sql;
        }

        /// <summary>
        /// Returns a string starting with "Erro:" on invalid parameters, otherwise a DataTable. The
        /// table has one row per DRE item, with an empty CodPai, and one row per plan account under
        /// it, with Cod "PC" plus the account code and CodPai set to the item code.
        /// </summary>
        public object Gerar()
        {
            if (CodEmpresas == 0 && VetEmpresas.Count == 0)
                return "Erro: Nenhuma empresa selecionada.";
            else if (string.IsNullOrWhiteSpace(DataInicial) || string.IsNullOrWhiteSpace(DataFinal))
                return "Erro: Período inicial e/ou final não informado.";

            // MontaPeriodos must run before any InicializaVetorValor call, because the vectors and
            // P columns are sized from _vetorPeriodo. January to December yields 12 months and is
            // accepted; 13 months or 6 years are refused.
            if (Agrupamento != Enumerados.TipoAgrupamentoDRE.Periodo)
            {
                MontaPeriodos();

                if (_vetorPeriodo.Count > 12 && Agrupamento == Enumerados.TipoAgrupamentoDRE.PorMes)
                    return "Erro: O período informado não pode ultrapassar 12 meses.";
                else if (_vetorPeriodo.Count > 5 && Agrupamento == Enumerados.TipoAgrupamentoDRE.PorAno)
                    return "Erro: O período informado não pode ultrapassar 5 anos.";

            }

            DataTable _tabRegimeCom = new DataTable();
            // A regime query runs only if at least one account of this DRE uses that regime.
            // Otherwise its table stays empty and column-less, which is why the Rows.Count checks
            // below come before any Compute.
            _sql = "Select top 1 ct.Cod From TAB_FinanceiroDreContas ct ";
            _sql += " Inner Join TAB_FinanceiroDreItens it on it.Cod = ct.CodFinanceiroDreItens ";
            _sql += " Where it.CodFinanceiroDre = " + CodDre.ToString();
            _sql += " And ct.Regime  = " + (int)Enumerados.TipoRegimeDRE.Competencia + " ";
            if (_db.PegaCampo("", "Cod", "", "", "Cod", _sql).Int() > 0)
                _tabRegimeCom = _db.GerarTabela(MontaSQLFinanceiroCompetencia(), "tab");

            /* Saídas negativas na tabela de lançamentos financeiros são consideradas como entrada.
               Incluso essa verificação para que a DRE não mostre o valor incorreto. 08/04/2020*/
            if (_tabRegimeCom.Rows.Count > 0)
            {
                for (int i = 0; i <= (_tabRegimeCom.Rows.Count - 1); i++)
                {
                    // Only rows whose Valor is zero are rewritten: titles, bank entries and card
                    // fees, which carry their amounts in Entradas/Saidas. Expense-type accounts
                    // take Saidas minus Entradas, all others Entradas minus Saidas. For example,
                    // an expense row with Entradas 20 and Saidas 150 becomes 130, and a revenue
                    // row with Entradas 200 and Saidas 20 becomes 180.
                    if (_tabRegimeCom.Rows[i]["Valor"].ToString().Decimal() == 0)
                    {
                        // Contas de Despesa
                        switch (_tabRegimeCom.Rows[i]["TipoDespesa"].ToString().Int())
                        {
                            case (int)Enumerados.TipoDespesaDRE.CustoDespesaVariavel:
                            case (int)Enumerados.TipoDespesaDRE.DespesaAdministrativa:
                            case (int)Enumerados.TipoDespesaDRE.DespesaComVendas:
                            case (int)Enumerados.TipoDespesaDRE.DespesaOperacional:
                            case (int)Enumerados.TipoDespesaDRE.DespesaDemaisDespesas:
                                _tabRegimeCom.Rows[i]["Valor"] = _tabRegimeCom.Rows[i]["Saidas"].ToString().Decimal() - _tabRegimeCom.Rows[i]["Entradas"].ToString().Decimal();
                                break;

                            default:
                                _tabRegimeCom.Rows[i]["Valor"] = _tabRegimeCom.Rows[i]["Entradas"].ToString().Decimal() - _tabRegimeCom.Rows[i]["Saidas"].ToString().Decimal();
                                break;

                        }
                    }
                }
            }
            DataTable _tabRegimeCai = new DataTable();
            _sql = "Select top 1 ct.Cod From TAB_FinanceiroDreContas ct ";
            _sql += " Inner Join TAB_FinanceiroDreItens it on it.Cod = ct.CodFinanceiroDreItens ";
            _sql += " Where it.CodFinanceiroDre = " + CodDre.ToString();
            _sql += " And ct.Regime  = " + (int)Enumerados.TipoRegimeDRE.Caixa + " ";
            // The cash regime follows the same pattern, using MontaSQLFinanceiroCaixa.
            if (_db.PegaCampo("", "Cod", "", "", "Cod", _sql).Int() > 0)
                _tabRegimeCai = _db.GerarTabela(MontaSQLFinanceiroCaixa(), "tab");

            if (_tabRegimeCai.Rows.Count > 0)
            {
                for (int i = 0; i <= (_tabRegimeCai.Rows.Count - 1); i++)
                {
                    // Se Valor é zero, calcula valor entre entradas e saídas
                    int codConta = _tabRegimeCai.Rows[i]["TipoDespesa"].ToString().Int();

                    // codConta holds the row's TipoDespesa, not an account code.
                    if (_tabRegimeCai.Rows[i]["Valor"].ToString().Decimal() == 0)
                    {
                        // Contas de Despesa
                        switch (codConta)
                        {
                            case (int)Enumerados.TipoDespesaDRE.CustoDespesaVariavel:
                            case (int)Enumerados.TipoDespesaDRE.DespesaAdministrativa:
                            case (int)Enumerados.TipoDespesaDRE.DespesaComVendas:
                            case (int)Enumerados.TipoDespesaDRE.DespesaOperacional:
                            case (int)Enumerados.TipoDespesaDRE.DespesaDemaisDespesas:
                                _tabRegimeCai.Rows[i]["Valor"] = _tabRegimeCai.Rows[i]["Saidas"].ToString().Decimal() - _tabRegimeCai.Rows[i]["Entradas"].ToString().Decimal();
                                break;

                            default:
                                _tabRegimeCai.Rows[i]["Valor"] = _tabRegimeCai.Rows[i]["Entradas"].ToString().Decimal() - _tabRegimeCai.Rows[i]["Saidas"].ToString().Decimal();
                                break;
                        }
                    }
                }
            }
            DataTable _tabRetorno = new DataTable();
            DataRow _rowTemp;

            // Result layout: identification columns, then one P/PercentualP pair per period in
            // period order, then the overall Valor with its percentage, and the flags copied from
            // the items.
            _tabRetorno.Columns.Add("Cod", typeof(string));
            _tabRetorno.Columns.Add("CodPai", typeof(string));
            _tabRetorno.Columns.Add("Descricao", typeof(string));

            if (Agrupamento != Enumerados.TipoAgrupamentoDRE.Periodo)
            {
                for (int i = 0; i <= (_vetorPeriodo.Count - 1); i++)
                {
                    _tabRetorno.Columns.Add("P" + i.ToString(), typeof(decimal));
                    _tabRetorno.Columns.Add("PercentualP" + i.ToString(), typeof(string));
                }
            }
            _tabRetorno.Columns.Add("Valor", typeof(decimal));
            _tabRetorno.Columns.Add("PercentualValor", typeof(string));
            _tabRetorno.Columns.Add("ItemBase", typeof(bool));
            _tabRetorno.Columns.Add("TipoCusto", typeof(int));
            // CodAGL, NivelAGL and IndVL are copied from the item query, which selects them as
            // empty strings.
            _tabRetorno.Columns.Add("CodAGL", typeof(string));
            _tabRetorno.Columns.Add("NivelAGL", typeof(string));
            _tabRetorno.Columns.Add("IndVL", typeof(string));

            DataTable _tabItensDre = new DataTable();
            // Items of the DRE in Sequencia order, with zero placeholders for Valor and each P
            // column that later receive the item totals.
            _sql = "  Select Cod, ";
            _sql += " Descricao, ";
            if (Agrupamento != Enumerados.TipoAgrupamentoDRE.Periodo)
            {
                for (int i = 0; i <= (_vetorPeriodo.Count - 1); i++)
                    _sql += " 0.00 as P" + i.ToString() + ", ";
            }
            _sql += " isnull(ItemBaseAnaliseVertical, 0) as ItemBaseAnaliseVertical, ";
            _sql += " isnull(TipoCusto, 0) as TipoCusto, ";
            _sql += " 0.00 as Valor, ";
            _sql += " '' as CodAGL, ";
            _sql += " '' as NivelAGL, ";
            _sql += " '' as IndVL ";
            _sql += " From TAB_FinanceiroDREItens ";
            _sql += " Where CodFinanceiroDre = " + CodDre.ToString();
            _sql += " Order By Sequencia ";
            _tabItensDre = _db.GerarTabela(_sql, "tab");

            DataTable _tabContasDre = new DataTable();
            DataTable _tabContasDreSub = new DataTable();
            DataTable _tabTemp = new DataTable();
            decimal _valor;
            // Accumulators: _valor and _vetorValor hold the current sub account, _valorBase and
            // _vetorValorBase the current item, and _valorContaBase and _vetorValorContaBase the
            // current configured account.
            decimal _valorBase = 0;
            decimal _valorContaBase = 0;
            bool _achouBase = false;
            bool _contasCMVZeradas = false;

            // Read again here so that item processing uses the same CMV mode that shaped the
            // competence SQL.
            _contasCMVZeradas = ContasCmv();

            ArrayList _vetorValor = new ArrayList();
            ArrayList _vetorValorBase = new ArrayList();
            ArrayList _vetorValorContaBase = new ArrayList();

            // Each vector holds one zero per period, or none when Agrupamento is Periodo, in which
            // case every per-period loop below is skipped.
            _vetorValor = InicializaVetorValor(_vetorValor);
            _vetorValorBase = InicializaVetorValor(_vetorValorBase);
            _vetorValorContaBase = InicializaVetorValor(_vetorValorContaBase);

            if (_tabItensDre != null)
            {
                for (int i1 = 0; i1 <= (_tabItensDre.Rows.Count - 1); i1++)
                {
                    bool _achouCmv;
                    // CMV accounts are read from the 'CMV-<conta>' rows only when the item
                    // mentions CMV and the DRE is in per-account CMV mode. In single-total mode,
                    // CMV items are filled later from the 'CMV' rows.
                    if (_tabItensDre.Rows[i1]["Descricao"].String().Contains("CMV") && _contasCMVZeradas)
                        _achouCmv = true;
                    else
                        _achouCmv = false;

                    // Column summed for CMV lookups, according to the item's TipoCusto; any other
                    // TipoCusto keeps Sum(Valor). Lookups for non-CMV items always sum Valor.
                    string _campoColunaSoma = "Sum(Valor)";

                    if (_tabItensDre.Rows[i1]["TipoCusto"].String().Int() == (int)Enumerados.TipoCustoItemDre.Importada)
                        _campoColunaSoma = "Sum(Valor)";
                    else if (_tabItensDre.Rows[i1]["TipoCusto"].String().Int() == (int)Enumerados.TipoCustoItemDre.CustoMedio)
                        _campoColunaSoma = "Sum(ValorCustoMedio)";
                    else if (_tabItensDre.Rows[i1]["TipoCusto"].String().Int() == (int)Enumerados.TipoCustoItemDre.CustoReposicao)
                        _campoColunaSoma = "Sum(ValorCustoReposicao)";
                    else if (_tabItensDre.Rows[i1]["TipoCusto"].String().Int() == (int)Enumerados.TipoCustoItemDre.Comercial)
                        _campoColunaSoma = "Sum(ValorComercial)";
                    else if (_tabItensDre.Rows[i1]["TipoCusto"].String().Int() == (int)Enumerados.TipoCustoItemDre.MedioComercial)
                        _campoColunaSoma = "Sum(ValorMedioComercial)";

                    // Accounts of Tipo 'P' linked to the item, each with the Operador that signs
                    // its contribution and the Regime whose table it reads.
                    _sql = "  Select ct.Operador, ";
                    _sql += " pc.Cod, ";
                    _sql += " pc.Conta, ";
                    _sql += " pc.Descricao, ";
                    if (Agrupamento != Enumerados.TipoAgrupamentoDRE.Periodo)
                    {
                        for (int i = 0; i <= (_vetorPeriodo.Count - 1); i++)
                            _sql += " 0.00 as P" + i.ToString() + ", ";
                    }
                    _sql += " 0.00 as Valor, ";
                    _sql += " ct.Regime ";
                    _sql += " From TAB_FinanceiroDREContas ct ";
                    _sql += " Inner Join TAB_ContabilidadePlanoContas pc on pc.Cod = ct.CodPlanoContas ";
                    _sql += " Where ct.Tipo = 'P' ";
                    _sql += " And ct.CodFinanceiroDREItens = " + _tabItensDre.Rows[i1]["Cod"]?.ToString();
                    _sql += " Order By pc.Conta ";
                    _tabContasDre = _db.GerarTabela(_sql, "tab");


                    if (_tabContasDre != null)
                    {
                        for (int i2 = 0; i2 <= (_tabContasDre.Rows.Count - 1); i2++)
                        {
                            _valor = 0;
                            _vetorValor = InicializaVetorValor(_vetorValor);
                            _valorContaBase = 0;
                            _vetorValorContaBase = InicializaVetorValor(_vetorValorContaBase);

                            // Every plan account whose code starts with the configured code, in
                            // Conta order; the configured account itself is included and sorts
                            // ahead of its longer descendants.
                            _sql = "  Select Cod, ";
                            _sql += " Conta, ";
                            _sql += " Descricao ";
                            _sql += " From TAB_ContabilidadePlanoContas ";
                            _sql += " Where Conta Like '" + EscapaTexto(_tabContasDre.Rows[i2]["Conta"]?.ToString()) + "%' ";
                            _sql += " Order By Conta ";

                            _tabContasDreSub = _db.GerarTabela(_sql, "tab");

                            for (int i3 = 0; i3 <= (_tabContasDreSub.Rows.Count - 1); i3++)
                            {
                                // The regime table is copied before each Compute, so the source
                                // tables are never changed by this loop.
                                _tabTemp = new DataTable();
                                if (_tabContasDre.Rows[i2]["Regime"].ToString().Int() == (int)Enumerados.TipoRegimeDRE.Caixa)
                                    _tabTemp = _tabRegimeCai.Copy();
                                else
                                    _tabTemp = _tabRegimeCom.Copy();
                                // Skips Compute when the regime has no rows, which also covers the
                                // column-less table of a regime the DRE does not use.
                                if (_tabTemp.Rows.Count > 0)
                                {
                                    if (_achouCmv)
                                        _valor = _tabTemp.Compute(_campoColunaSoma, "Conta Like 'CMV-" + _tabContasDreSub.Rows[i3]["Conta"]?.ToString() + "%'").Decimal();
                                    else
                                        _valor = _tabTemp.Compute("Sum(Valor)", "Conta Like '" + _tabContasDreSub.Rows[i3]["Conta"]?.ToString() + "%'").Decimal();

                                    if (Agrupamento != Enumerados.TipoAgrupamentoDRE.Periodo)
                                    {
                                        // Per-period filter: for PorMes and period "202403" it
                                        // reads "Mes = 03 And  Ano = 2024 And Conta Like ...". For
                                        // PorAno only the Ano test applies, so Substring(4, 2) is
                                        // never called on a four-character key.
                                        for (int i5 = 0; i5 <= (_vetorPeriodo.Count - 1); i5++)
                                        {
                                            if (_achouCmv)
                                                _vetorValor[i5] = _tabTemp.Compute(_campoColunaSoma, (Agrupamento == Enumerados.TipoAgrupamentoDRE.PorMes ? "Mes = " + _vetorPeriodo[i5].ToString().Substring(4, 2) + " And " : string.Empty).ToString() + "  Ano = " + _vetorPeriodo[i5].ToString().Substring(0, 4) + (!string.IsNullOrWhiteSpace(_tabContasDreSub.Rows[i3]["Conta"].String()) ? " And Conta Like 'CMV-" + _tabContasDreSub.Rows[i3]["Conta"]?.ToString() + "%'" : string.Empty)).Decimal();
                                            else
                                                _vetorValor[i5] = _tabTemp.Compute("Sum(Valor)", (Agrupamento == Enumerados.TipoAgrupamentoDRE.PorMes ? "Mes = " + _vetorPeriodo[i5].ToString().Substring(4, 2) + " And " : string.Empty).ToString() + "  Ano = " + _vetorPeriodo[i5].ToString().Substring(0, 4) + (!string.IsNullOrWhiteSpace(_tabContasDreSub.Rows[i3]["Conta"].String()) ? " And Conta Like '" + _tabContasDreSub.Rows[i3]["Conta"]?.ToString() + "%'" : string.Empty)).Decimal();
                                        }
                                    }
                                }

                                // Only the first sub account row feeds the item and account
                                // totals. Its Like filter already covers all deeper accounts, so
                                // adding the later rows would count them twice. The Operador of
                                // the configured account decides between adding and subtracting.
                                if (i3 == 0)
                                {
                                    if (_tabContasDre.Rows[i2]["Operador"].String() == "+")
                                    {
                                        // Soma Valor
                                        for (int i4 = 0; i4 <= (_vetorValor.Count - 1); i4++)
                                        {
                                            _vetorValorBase[i4] = _vetorValorBase[i4].ToString().Decimal() + _vetorValor[i4].ToString().Decimal();
                                            _vetorValorContaBase[i4] = _vetorValorContaBase[i4].ToString().Decimal() + _vetorValor[i4].ToString().Decimal();
                                        }

                                        _valorBase += _valor;
                                        _valorContaBase += _valor;
                                    }
                                    else
                                    {
                                        for (int i4 = 0; i4 <= (_vetorValor.Count - 1); i4++)
                                        {
                                            _vetorValorBase[i4] = _vetorValorBase[i4].ToString().Decimal() - _vetorValor[i4].ToString().Decimal();
                                            _vetorValorContaBase[i4] = _vetorValorContaBase[i4].ToString().Decimal() - _vetorValor[i4].ToString().Decimal();
                                        }
                                        _valorBase -= _valor;
                                        _valorContaBase -= _valor;
                                    }
                                }

                                // Every sub account is still listed under the item, with Cod
                                // prefixed "PC" so the later passes can tell account rows from
                                // item rows.
                                _rowTemp = _tabRetorno.NewRow();
                                _rowTemp["Cod"] = "PC" + _tabContasDreSub.Rows[i3]["Cod"]?.ToString();
                                _rowTemp["CodPai"] = _tabItensDre.Rows[i1]["Cod"];
                                _rowTemp["Descricao"] = _tabContasDreSub.Rows[i3]["Conta"]?.ToString() + " - " + _tabContasDreSub.Rows[i3]["Descricao"]?.ToString();
                                if (Agrupamento != Enumerados.TipoAgrupamentoDRE.Periodo)
                                {
                                    for (int i6 = 0; i6 <= (_vetorPeriodo.Count - 1); i6++)
                                        _rowTemp["P" + i6.ToString()] = _vetorValor[i6].ToString().Decimal();
                                }
                                _rowTemp["Valor"] = _valor;

                                _rowTemp["CodAGL"] = _tabItensDre.Rows[i1]["CodAGL"];
                                _rowTemp["NivelAGL"] = _tabItensDre.Rows[i1]["NivelAGL"];
                                _rowTemp["IndVL"] = _tabItensDre.Rows[i1]["IndVL"];

                                _tabRetorno.Rows.Add(_rowTemp);
                            }

                            if (Agrupamento != Enumerados.TipoAgrupamentoDRE.Periodo)
                            {
                                for (int i8 = 0; i8 <= (_vetorPeriodo.Count - 1); i8++)
                                    _tabContasDre.Rows[i2]["P" + i8.ToString()] = _vetorValorContaBase[i8].ToString().Decimal();
                            }
                            _tabContasDre.Rows[i2]["Valor"] = _valorContaBase;
                        }
                    }

                    // The item total is the signed sum of its configured accounts; for example, +
                    // revenue 1000 and - deductions 80 give 920.
                    if (Agrupamento != Enumerados.TipoAgrupamentoDRE.Periodo)
                    {
                        for (int i10 = 0; i10 <= (_vetorPeriodo.Count - 1); i10++)
                            _tabItensDre.Rows[i1]["P" + i10.ToString()] = _vetorValorBase[i10].ToString().Decimal();
                    }
                    _tabItensDre.Rows[i1]["Valor"] = _valorBase;

                    // The item row is appended after its account rows, so in Rows order the
                    // children precede their parent.
                    _rowTemp = _tabRetorno.NewRow();
                    _rowTemp["Cod"] = _tabItensDre.Rows[i1]["Cod"];
                    _rowTemp["CodPai"] = "";
                    _rowTemp["Descricao"] = _tabItensDre.Rows[i1]["Descricao"];

                    if (Agrupamento != Enumerados.TipoAgrupamentoDRE.Periodo)
                    {
                        for (int i11 = 0; i11 <= (_vetorPeriodo.Count - 1); i11++)
                            _rowTemp["P" + i11.ToString()] = _vetorValorBase[i11].ToString().Decimal();
                    }
                    _rowTemp["Valor"] = _valorBase;

                    // An item flagged ItemBaseAnaliseVertical becomes the base of the percentage
                    // step, and _achouBase enables that step.
                    if (_tabItensDre.Rows[i1]["ItemBaseAnaliseVertical"].Bool())
                    {
                        _rowTemp["ItemBase"] = true;
                        _achouBase = true;
                    }
                    if (_tabItensDre.Rows[i1]["TipoCusto"].String().Int() > 0)
                        _rowTemp["TipoCusto"] = _tabItensDre.Rows[i1]["TipoCusto"].String().Int();
                    _rowTemp["CodAGL"] = _tabItensDre.Rows[i1]["CodAGL"];
                    _rowTemp["NivelAGL"] = _tabItensDre.Rows[i1]["NivelAGL"];
                    _rowTemp["IndVL"] = _tabItensDre.Rows[i1]["IndVL"];

                    _tabRetorno.Rows.Add(_rowTemp);

                    // Resetting here keeps each item's total independent, and it lets the formula
                    // pass below start from zero.
                    _vetorValorBase = InicializaVetorValor(_vetorValorBase);
                    _valorBase = 0;
                }
            }


            // In single-total CMV mode, every item row whose description contains CMV is
            // overwritten with the net 'CMV' total (sales minus returns). The total is taken per
            // period and overall, from the cost column that matches the item's TipoCusto.
            string _campoColunaSomaCmv = "Sum(Valor)";
            if (_contasCMVZeradas == false)
            {
                if (_tabRegimeCom.Rows.Count > 0)
                {
                    // Processa CMV calculado
                    for (int i = 0; i <= (_tabRetorno.Rows.Count - 1); i++)
                    {
                        // The "PC" test keeps account rows out, even when their description
                        // contains CMV.
                        if (_tabRetorno.Rows[i]["Descricao"].String().Contains("CMV") && !_tabRetorno.Rows[i]["Cod"].ToString().Contains("PC"))
                        {
                            if (_tabRetorno.Rows[i]["TipoCusto"].String().Int() == (int)Enumerados.TipoCustoItemDre.Importada)
                                _campoColunaSomaCmv = "Sum(Valor)";
                            else if (_tabRetorno.Rows[i]["TipoCusto"].String().Int() == (int)Enumerados.TipoCustoItemDre.CustoMedio)
                                _campoColunaSomaCmv = "Sum(ValorCustoMedio)";
                            else if (_tabRetorno.Rows[i]["TipoCusto"].String().Int() == (int)Enumerados.TipoCustoItemDre.CustoReposicao)
                                _campoColunaSomaCmv = "Sum(ValorCustoReposicao)";
                            else if (_tabRetorno.Rows[i]["TipoCusto"].String().Int() == (int)Enumerados.TipoCustoItemDre.Comercial)
                                _campoColunaSomaCmv = "Sum(ValorComercial)";
                            else if (_tabRetorno.Rows[i]["TipoCusto"].String().Int() == (int)Enumerados.TipoCustoItemDre.MedioComercial)
                                _campoColunaSomaCmv = "Sum(ValorMedioComercial)";

                            if (Agrupamento != Enumerados.TipoAgrupamentoDRE.Periodo)
                            {
                                for (int k = 0; k <= (_vetorPeriodo.Count - 1); k++)
                                {
                                    // Example filter for PorMes period "202401": "Mes = 01 And Ano
                                    // = 2024 And Conta = 'CMV'".
                                    _tabRetorno.Rows[i]["P" + k.ToString()] = _tabRegimeCom.Compute(_campoColunaSomaCmv, (Agrupamento == Enumerados.TipoAgrupamentoDRE.PorMes ? "Mes = " + _vetorPeriodo[k].ToString().Substring(4, 2) + " And" : string.Empty).ToString() + " Ano = " + _vetorPeriodo[k].ToString().Substring(0, 4) + " And Conta = 'CMV'").Decimal();
                                }
                            }
                            _tabRetorno.Rows[i]["Valor"] = _tabRegimeCom.Compute(_campoColunaSomaCmv, "Conta = 'CMV'").Decimal();
                        }
                    }
                }
            }


            // Formula pass: for each item row, the accounts of Tipo 'I' name another item by its
            // code in CodplanoContas. That item's current Valor and P values are added or
            // subtracted, and the resulting sum is added to this row.
            if (_tabRetorno != null)
            {
                for (int i = 0; i <= (_tabRetorno.Rows.Count - 1); i++)
                {

                    if (!_tabRetorno.Rows[i]["Cod"].ToString().Contains("PC"))
                    {
                        _sql = "  Select ct.* ";
                        _sql += " From TAB_FinanceiroDREContas ct ";
                        _sql += " Where ct.Tipo = 'I' ";
                        _sql += " And ct.CodFinanceiroDREItens = " + _tabRetorno.Rows[i]["Cod"]?.ToString();
                        _tabTemp = _db.GerarTabela(_sql, "tab");

                        if (_tabTemp != null)
                        {
                            for (int i1 = 0; i1 <= (_tabTemp.Rows.Count - 1); i1++)
                            {
                                // The first row whose Cod equals the referenced code is used, and
                                // "PC" rows cannot match a plain code. Rows are processed in table
                                // order, so an earlier referenced item already includes its own
                                // formula result, while a later one contributes only its account
                                // total.
                                for (int i2 = 0; i2 <= (_tabRetorno.Rows.Count - 1); i2++)
                                {
                                    if (_tabRetorno.Rows[i2]["Cod"].String() == _tabTemp.Rows[i1]["CodplanoContas"].String())
                                    {
                                        if (_tabTemp.Rows[i1]["Operador"].String() == "+")
                                        {
                                            _valorBase += _tabRetorno.Rows[i2]["Valor"].ToString().Decimal();
                                            // _vetorValorBase has one entry per period, so under
                                            // Periodo no P column is read.
                                            for (int i3 = 0; i3 <= (_vetorValorBase.Count - 1); i3++)
                                                _vetorValorBase[i3] = _vetorValorBase[i3].ToString().Decimal() + _tabRetorno.Rows[i2]["P" + i3.ToString()].ToString().Decimal();
                                        }
                                        else
                                        {
                                            _valorBase -= _tabRetorno.Rows[i2]["Valor"].ToString().Decimal();
                                            for (int i3 = 0; i3 <= (_vetorValorBase.Count - 1); i3++)
                                                _vetorValorBase[i3] = _vetorValorBase[i3].ToString().Decimal() - _tabRetorno.Rows[i2]["P" + i3.ToString()].ToString().Decimal();
                                        }
                                        break;
                                    }
                                }
                            }
                        }
                    }

                    if (Agrupamento != Enumerados.TipoAgrupamentoDRE.Periodo)
                    {
                        for (int i4 = 0; i4 <= (_vetorPeriodo.Count - 1); i4++)
                            _tabRetorno.Rows[i]["P" + i4.ToString()] = _tabRetorno.Rows[i]["P" + i4.ToString()].ToString().Decimal() + _vetorValorBase[i4].ToString().Decimal();
                    }
                    // Account rows skip the formula lookup, so zero is added and their values stay
                    // as computed.
                    _tabRetorno.Rows[i]["Valor"] = _tabRetorno.Rows[i]["Valor"].ToString().Decimal() + _valorBase;
                    _valorBase = 0;
                    _vetorValorBase = InicializaVetorValor(_vetorValorBase);
                }

                // Sorting the DefaultView leaves Rows in insertion order, which the removal and
                // percentage loops below still iterate.
                _tabRetorno.DefaultView.Sort = "CodPai";
            }

            if (MostrarContasZeradas == false)
            {
                if (_tabRetorno != null)
                {
                    // Backward iteration keeps the indexes valid while rows are removed. Only
                    // Valor is tested, so a row whose total is zero is dropped even when some of
                    // its P columns are not.
                    for (int i = (_tabRetorno.Rows.Count - 1); i >= 0; i += -1)
                    {
                        if (_tabRetorno.Rows[i]["Valor"].ToString().Decimal() == 0)
                            _tabRetorno.Rows.Remove(_tabRetorno.Rows[i]);
                    }

                    _tabRetorno.DefaultView.Sort = "CodPai";
                }
            }

            // Percentages are computed against the first row flagged ItemBase, the first element
            // of _rowTemps.
            if (_achouBase && _tabRetorno != null)
            {
                // Calcula o percentual de cada item
                bool _achouTabela = false;
                DataRow[] _rowTemps;

                _rowTemps = _tabRetorno.Select("ItemBase = True");

                // Only rows at or after the base row in Rows order get percentages, and only item
                // rows: account rows hold the item code in CodPai, while item rows hold an empty
                // one.
                for (int i = 0; i <= (_tabRetorno.Rows.Count - 1); i++)
                {
                    if (!_achouTabela && _tabRetorno.Rows[i]["ItemBase"].Bool())
                        _achouTabela = true;

                    if (_achouTabela && _tabRetorno.Rows[i]["CodPai"].ToString().Int() == 0)
                    {
                        if (Agrupamento != Enumerados.TipoAgrupamentoDRE.Periodo)
                        {
                            for (int i1 = 0; i1 <= (_vetorPeriodo.Count - 1); i1++)
                            {
                                // Each period and the total are divided by the base row's value in
                                // the same column and multiplied by 100; for example, 250 against
                                // a base of 1000 gives 25. The result is passed to
                                // FormatHelper.Valor with the arguments 2, 2 and suffixed with %,
                                // and a zero base yields "0%".
                                if (_rowTemps[0]["P" + i1.ToString()].ToString().Decimal() == 0)
                                    _tabRetorno.Rows[i]["PercentualP" + i1.ToString()] = 0.ToString() + @"%";
                                else
                                    _tabRetorno.Rows[i]["PercentualP" + i1.ToString()] = FormatHelper.Valor(_tabRetorno.Rows[i]["P" + i1.ToString()].ToString().Decimal() / _rowTemps[0]["P" + i1.ToString()].ToString().Decimal() * 100, 2, 2) + @"%";
                            }
                        }
                        if (_rowTemps[0]["Valor"].ToString().Decimal() == 0)
                            _tabRetorno.Rows[i]["PercentualValor"] = 0.ToString() + @"%";
                        else
                            _tabRetorno.Rows[i]["PercentualValor"] = FormatHelper.Valor(_tabRetorno.Rows[i]["Valor"].ToString().Decimal() / _rowTemps[0]["Valor"].ToString().Decimal() * 100, 2, 2) + @"%";
                    }
                }
            }
            // The return type is object, so callers must check for an error string before using
            // the table.
            return _tabRetorno;
        }

        /// <summary>
        /// True when this DRE has an item whose description contains CMV with at least one account
        /// line of any Tipo. The result switches the competence SQL to per-account
        /// 'CMV-&lt;conta&gt;' rows and makes Gerar match CMV accounts by that label.
        /// </summary>
        private bool ContasCmv()
        {
            string sql = "Select it.Cod From TAB_FinanceiroDreItens it Inner Join TAB_FinanceiroDreContas cta on cta.CodFinanceiroDreItens = it.Cod ";
            sql += " Where it.CodFinanceiroDre = " + CodDre.ToString() + " And it.Descricao like '%CMV%' ";
            if (_db.PegaCampo("TAB_FinanceiroDreItens", "Cod", "", "", "Cod", sql).Int() > 0)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Clears the given list in place and refills it with one 0.0 per period, returning the
        /// same instance: with three periods it becomes [0, 0, 0], and under Periodo it is empty.
        /// The values are boxed doubles, later read through ToString().Decimal().
        /// </summary>
        private ArrayList InicializaVetorValor(ArrayList vetor)
        {
            vetor.Clear();

            for (int i8 = 0; i8 <= (_vetorPeriodo.Count - 1); i8++)
                vetor.Add(0.0d);

            return vetor;
        }

        /// <summary>
        /// Fills _vetorPeriodo from DataInicial to DataFinal. Each loop adds a key before testing,
        /// so at least one period is produced even when DataFinal precedes DataInicial.
        /// </summary>
        private void MontaPeriodos()
        {
            _vetorPeriodo.Clear();

            if (Agrupamento == Enumerados.TipoAgrupamentoDRE.PorMes)
            {
                int _ano = ConversorHelper.Date(DataInicial).ToString("yyyy").Int();
                int _mes = ConversorHelper.Date(DataInicial).ToString("MM").Int();

                while (true)
                {
                    _vetorPeriodo.Add(_ano.ToString("0000") + _mes.ToString("00"));

                    // December rolls over to January of the next year, which keeps the keys in
                    // yyyyMM order.
                    if (_mes == 12)
                    {
                        _mes = 1;
                        _ano += 1;

                    }
                    else
                        _mes += 1;


                    // Stops once the next month is past the final month: 15/11/2023 to 02/02/2024
                    // yields 202311, 202312, 202401 and 202402, because 202403 > 202402.
                    if (ConversorHelper.Date(DataFinal).ToString("yyyyMM").Int() < (_ano.ToString("0000") + _mes.ToString("00")).Int())
                        break;
                }

            }
            else if (Agrupamento == Enumerados.TipoAgrupamentoDRE.PorAno)
            {
                int _ano;

                _ano = ConversorHelper.Date(DataInicial).ToString("yyyy").Int();

                while (true)
                {
                    _vetorPeriodo.Add(_ano.ToString("0000"));

                    _ano += 1;

                    // Years 2021 to 2023 yield 2021, 2022 and 2023, because 2024 > 2023.
                    if (ConversorHelper.Date(DataFinal).ToString("yyyy").Int() < _ano.ToString("0000").Int())
                        break;
                }
            }
        }

        /// <summary>
        /// Verifica se o CMV da DRE selecionada deve ser agrupado apenas os produtos que tem o Grupo relacionado ao centro de Custo
        /// </summary>
        /// <param name="codFinanceiroDre"></param>
        /// <returns></returns>
        private bool VerificaCMVControlaCentrosCustosGruposProdutos(int codFinanceiroDre)
        {
            // Reads ConsiderarProdutosGruposReferenteCentroCusto from one CMV item of the DRE (top
            // 1), with null read as 0. When true and a cost-center filter is set, CMV products are
            // limited to the groups that match that filter.
            StringBuilder _sql = new StringBuilder();
            _sql.Append("Select top 1 isnull(ConsiderarProdutosGruposReferenteCentroCusto,0) as ConsiderarProdutosGruposReferenteCentroCusto ");
            _sql.AppendLine(" From TAB_FinanceiroDreItens  ");
            _sql.AppendLine(" Where CodFinanceiroDre = " + codFinanceiroDre + " And Descricao like '%CMV%' ");

            return _db.PegaCampo("", "ConsiderarProdutosGruposReferenteCentroCusto", "", "", "Cod", _sql.ToString()).Bool();
        }

        /// <summary>
        /// Doubles single quotes so the text stays inside a SQL string literal; for example, d'agua
        /// becomes d''agua. Null stays null, which concatenates as an empty literal.
        /// </summary>
        private static string EscapaTexto(string valor)
        {
            return valor?.Replace("'", "''");
        }
    }
}
