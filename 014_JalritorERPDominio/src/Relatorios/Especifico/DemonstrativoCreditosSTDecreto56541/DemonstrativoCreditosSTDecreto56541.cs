/*
 * Builds a credit statement for the products a company has in stock on a given date. It comes in
 * two layouts: a standard one with a subreport of notes for each product, and an ECac one that
 * lists the note items flat. A public layout method stores the layout in the filters and calls
 * GerarRelatorio. That method checks the company and date, builds the filter captions, then has
 * CarregaInventario run the inventory SQL and turn each stocked product into a credit row through
 * RetornaDemonstrativoCreditos. GeraListaNotasAnteriores supplies the latest purchase note items
 * that cover each product's stock. The helpers read the filters from a field, so the layout must
 * be set before any of them run.
 */
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Rec_DemonstrativoCreditosSTDecreto56541 = Jalritor.ERP.Dominio.Relatorios.Especifico.DemonstrativoCreditosSTDecreto56541.Rec_DemonstrativoCreditosSTDecreto56541;
using ReportViewer = Jalritor.ERP.Dominio.Relatorios.Impressao.ReportViewer;
using System.Text;
using System.Linq;
using System.Web.UI;
using Evvavex.Util;
using LinqKit;
using Jalritor.Util.UI.Mensagens.Exception;
using Microsoft.Reporting.WebForms;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.Inventario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.Inventario.Entidades;

namespace Jalritor.ERP.Dominio.Relatorios.Especifico.DemonstrativoCreditosSTDecreto56541
{
    /// <summary>
    /// Holds the state of one report run: the filters, the caption list, the credit rows and the
    /// note rows. The helpers fill these in a fixed order.
    /// </summary>
    public class DemonstrativoCreditosSTDecreto56541
    {
        /// <summary>
        /// The panel that the finished ReportViewer renders into, in both layout methods.
        /// </summary>
        private readonly UpdatePanel _upp;
        /// <summary>
        /// Set at the start of GerarRelatorio and read by CarregaInventario,
        /// RetornaDemonstrativoCreditos and GeraListaNotasAnteriores, especially for its Layout and
        /// CodEmpresas.
        /// </summary>
        private FiltrosDemonstrativoCreditosSTDecreto56541 filtros;
        /// <summary>
        /// Caption rows for the Filtro subreport. The list is created only in the constructor, so
        /// each MontaFiltros call on the same instance appends to the same list.
        /// </summary>
        private List<Filtro> _filtros;
        /// <summary>
        /// Filled by CarregaInventario; after that call it is an empty list when the inventory has
        /// no products, never null.
        /// </summary>
        private List<MV_DemonstrativoCreditos> demonstrativoCreditos;
        /// <summary>
        /// Used two ways: as the flattened ECac data source, and as a scratch value that the
        /// subreport handler overwrites for each product.
        /// </summary>
        private List<MV_DemonstrativoCreditosNotas> demonstrativoCreditosNotas;
        private readonly DataBaseEntities _db = null;

        /// <summary>
        /// Uses the given context so callers can share one; when db is null it creates its own
        /// DataBaseEntities.
        /// </summary>
        public DemonstrativoCreditosSTDecreto56541(UpdatePanel upp, DataBaseEntities  db = null)
        {
            _upp = upp;
            _db = ((db == null) ? new DataBaseEntities() : db);
            this._filtros = new List<Filtro>();
        }

        /// <summary>
        /// Sets Layout before GerarRelatorio because the SQL columns, joins and row colours depend
        /// on it.
        /// </summary>
        public void GerarLayoutPadrao(FiltrosDemonstrativoCreditosSTDecreto56541 filtros)
        {
            filtros.Layout = Enumerados.LayoutDemonstrativoCreditosSTDecreto56541.Padrao;
            GerarRelatorio(filtros).Gerar(_upp);
        }

        /// <summary>
        /// Same flow as the standard layout, but GeraListaNotasAnteriores adds company, product and
        /// item-number columns for the ECac report.
        /// </summary>
        public void GerarLayoutECac(FiltrosDemonstrativoCreditosSTDecreto56541 filtros)
        {
            filtros.Layout = Enumerados.LayoutDemonstrativoCreditosSTDecreto56541.ECac;
            GerarRelatorio(filtros).Gerar(_upp);
        }

        /// <summary>
        /// Validation comes first, so no query runs for a request without a company or date. The
        /// order MontaFiltros, CarregaInventario, viewer setup matters because the viewer setup
        /// uses demonstrativoCreditos.
        /// </summary>
        private ReportViewer GerarRelatorio(FiltrosDemonstrativoCreditosSTDecreto56541 filtros)
        {
            this.filtros = filtros;

            // A company code of 0 counts as not given; the validation names the CodEmpresas
            // property so the UI can mark that field.
            if (filtros.CodEmpresas == 0)
                throw new RegraDeNegocioException("Empresa não informada.", new Util.UI.Mensagens.AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosDemonstrativoCreditosSTDecreto56541>((System.Linq.Expressions.Expression<Func<FiltrosDemonstrativoCreditosSTDecreto56541, object>>)(x => x.CodEmpresas)), null, 0));

            // DateTime.MinValue is the unset date, and it is rejected here before any SQL builds a
            // date from it.
            if (filtros.Data == DateTime.MinValue)
            {
                throw new RegraDeNegocioException("Data não informada.", new List<Util.UI.Mensagens.AttributeValidation>
                {
                    new Util.UI.Mensagens.AttributeValidation("Data", null, 0)
                });
            }

            MontaFiltros();

            // Loads the products and their credit rows into demonstrativoCreditos before either
            // layout reads them.
            CarregaInventario();
            var reportView = new ReportViewer();
            // In the standard layout the main report lists one row per product. The notes for a
            // product are supplied on demand through LocalReport_SubreportProcessing, and the
            // filter captions through the Filtro subreport.
            if (filtros.Layout.Equals(Enumerados.LayoutDemonstrativoCreditosSTDecreto56541.Padrao))
            {
                reportView.ReportDefinition = Rec_DemonstrativoCreditosSTDecreto56541.DemonstrativoCreditosSTDecreto56541;
                reportView.ReportDataSource.Add(new Impressao.ReportDataSource("MV_DemonstrativoCreditos", demonstrativoCreditos));
                reportView.SubreportDefinition.Add(new SubreportDefinition("MV_DemonstrativoCreditosNotas", Rec_DemonstrativoCreditosSTDecreto56541.DemonstrativoCreditosSTDecreto56541NotasFiscais));
                reportView.SubreportDefinition.Add(new SubreportDefinition("Filtro", Rec_Filtro.Filtro));
                reportView.SubreportProcessing = LocalReport_SubreportProcessing;
                reportView.CodEmpresaLogo = filtros.CodEmpresas;
            }
            else
            {
                // The ECac layout has no subreports, so every product's notes are concatenated
                // into one list, in product order and newest item first within a product.
                demonstrativoCreditosNotas = new List<MV_DemonstrativoCreditosNotas>();
                foreach (MV_DemonstrativoCreditos credito in demonstrativoCreditos)
                {
                    demonstrativoCreditosNotas.AddRange(credito.Notas);
                }
                reportView.ReportDefinition = Rec_DemonstrativoCreditosSTDecreto56541.DemonstrativoCreditosSTDecreto56541ECac;
                reportView.ReportDataSource.Add(new Impressao.ReportDataSource("MV_DemonstrativoCreditosNotas", demonstrativoCreditosNotas));
            }
            reportView.ModoImpressao = filtros.ModoImpressao;
            return reportView;
        }

        /// <summary>
        /// Builds the inventory request with fixed settings, apart from the company, date, CEST and
        /// NCM values taken from the report filters. It runs the SQL that Inventario generates and
        /// maps each result row onto ProdutoInventario by column name.
        /// </summary>
        void CarregaInventario()
        {
            var credito = new List<MV_DemonstrativoCreditos>();

            var inventario = new Inventario(_db);

            var filtros = new Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.Inventario.Entidades.Filtros
            {
                CodEmpresas = this.filtros.CodEmpresas,
                Data = this.filtros.Data,
                CESTs = this.filtros.CESTs,
                NCMs = this.filtros.NCMs,
                TipoMotivoInventario = "02",
                TipoCustoInventario = "0",
                ControlaGraos = false,
                CreditoDecreto54308 = false,
                CodPrecosDeposito = 0,
                ControlaCliente = "",
                CodLocaisDeTerceiros = "",
                CodLocaisEmTerceiros = ""
            };

            // The inventory query only produces SQL text; it runs on the same context here.
            string sqlRows = inventario.SQLInventarioEFD(filtros);

            var produtosEstoque = _db.Database.SqlQuery<ProdutoInventario>(sqlRows).ToList();

            // With no products in stock the credit list stays empty, and GeraListaNotasAnteriores
            // is never called.
            if (produtosEstoque != null && produtosEstoque.Count > 0)
            {
                credito = RetornaDemonstrativoCreditos(produtosEstoque, this.filtros.CodEmpresas, this.filtros.Data);
            }

            demonstrativoCreditos = credito;
        }

        /// <summary>
        /// Makes one row per stocked product, then attaches the purchase note items that cover its
        /// stock. It reads the filtros field for the layout colour, so it relies on GerarRelatorio
        /// having set that field first.
        /// </summary>
        public List<MV_DemonstrativoCreditos> RetornaDemonstrativoCreditos(List<ProdutoInventario> produtosEstoque, int codEmpresas, DateTime data)
        {
            var DemonstrativoCreditos = new List<MV_DemonstrativoCreditos>();

            foreach (ProdutoInventario item in produtosEstoque)
            {
                DemonstrativoCreditos.Add(new MV_DemonstrativoCreditos
                {
                    CodProdutos = item.Cod,
                    Produto = item.Descricao,
                    Aliquota = (item.Aliquota != null && item.Aliquota > 0) ? item.Aliquota.GetValueOrDefault() : 17.00m,
                    CST = item.CST.ToString(),
                    NCM = item.NCM,
                    QuantidadeEstoque = item.EstoqueAtual,
                    CustoMedio = item.CustoMedio
                });
            }

            // Each returned note item belongs to one product and carries the quantity it uses of
            // that product's stock.
            var listStNotasAnteriores = GeraListaNotasAnteriores(codEmpresas, produtosEstoque, data);

            if (listStNotasAnteriores != null && listStNotasAnteriores.Count > 0)
            {
                foreach (MV_DemonstrativoCreditos dem in DemonstrativoCreditos)
                {
                    // Total credit is the sum of ValorCredito over that product's note items. For
                    // example, items worth 20.00 and 14.00 give 34.00.
                    dem.ValorCreditoTotal = listStNotasAnteriores.Where(x => x.CodProdutos == dem.CodProdutos).Select(x => x.ValorCredito).Sum();
                    // Worked example: a total of 34.00 over a stock of 20 gives a unit credit of
                    // 1.7000 (four decimals).
                    dem.ValorCreditoUnitario = ConversorHelper.Round(dem.ValorCreditoTotal / dem.QuantidadeEstoque, 4);
                    // The unit base is the unit credit divided by the rate as a fraction. At 17
                    // percent, 1.7000 / 0.17 gives 10.00.
                    dem.ValorBaseCalculoUnitario = ConversorHelper.Round(dem.ValorCreditoUnitario / (dem.Aliquota / 100), 2);
                    if (dem.ValorCreditoTotal > 0)
                    {
                        dem.DescricaoCredito = "COM CRÉDITO";
                        // Only rows with a positive credit are labelled; the standard layout
                        // highlights them and ECac keeps them white.
                        dem.CorLinha = filtros.Layout.Equals(Enumerados.LayoutDemonstrativoCreditosSTDecreto56541.Padrao) ? "#caebfc" : "#ffffff";
                    }
                    // Items are attached newest first, the same order the SQL uses to cap
                    // quantities, so the subreport lists them the same way.
                    foreach (MV_DemonstrativoCreditosNotas itSt in listStNotasAnteriores.Where(x => x.CodProdutos == dem.CodProdutos).OrderByDescending(x => x.CodNotasItens).ToList())
                    {
                        // The base is computed per item with the product's rate: a unit credit of
                        // 3.40 at 17 percent gives 20.00.
                        itSt.ValorBaseCalculoUnitario = ConversorHelper.Round(itSt.ValorCreditoUnitario / (dem.Aliquota/100), 2);

                        // An item with no credit is still listed, but shows no quantity used.
                        if (itSt.ValorCredito == 0)
                        {
                            itSt.QuantidadeUtilizada = 0;
                        }

                        dem.Notas.Add(itSt);
                    }
                }
            }

            // Products with no purchase note item are marked with their own label and colour, and
            // their total shows the average cost in place of a credit. This runs after the
            // rate-based labelling, so it overrides it for these rows.
            DemonstrativoCreditos.Where(x => x.Notas.Count == 0).ForEach(x =>
            {
                x.DescricaoCredito = "SEM NOTA FISCAL";
                x.CorLinha = "NavajoWhite";
                x.ValorCreditoTotal = x.CustoMedio;
            });

            // 0 and 0.00m are equal decimals but differ in scale; setting 0.00m makes the default
            // text form show two decimals.
            DemonstrativoCreditos.Where(x => x.ValorCreditoTotal == 0).ForEach(x => x.ValorCreditoTotal = 0.00m);

            return DemonstrativoCreditos;
        }

        /// <summary>
        /// Builds and runs one T-SQL batch that returns, per product, the newest purchase note
        /// items up to the date whose quantities add up to the stock quantity. The stock quantities
        /// go in a temp table that the final select reads.
        /// </summary>
        private List<MV_DemonstrativoCreditosNotas> GeraListaNotasAnteriores(int codEmpresas, List<ProdutoInventario> produtosEstoque, DateTime data)
        {
            // The company's CRT decides how the per-unit ICMS and ST values are derived; if the
            // company is not found, FirstOrDefault gives the default value and the else branch
            // applies.
            var crtEmpresas = _db.TAB_Empresas.Where(x => x.Cod == codEmpresas).Select(x => x.CRT).FirstOrDefault();

            var query = new StringBuilder();
            query.Clear();

            // Day-month-year date format for the session, matching the style-103 conversion of the
            // cutoff date further down.
            query.AppendLine(" Set dateformat dmy; ");
            // Drops a leftover temp table first, so the batch can run again on a connection where
            // it still exists.
            query.AppendLine("If Object_Id('tempdb..#tmpComprasProdutos') Is Not Null Drop Table #tmpComprasProdutos;");
            query.AppendLine("Create Table #tmpComprasProdutos (CodEmpresas int, CodProdutos int, Quantidade decimal (20,4));");
            foreach (var item in produtosEstoque.Select(x => new { x.Cod, Quantidade = x.EstoqueAtual }))
            {
                query.AppendLine("Insert into #tmpComprasProdutos (CodEmpresas, CodProdutos, Quantidade) values ");
                // The decimal's text form can use a comma as separator under the current culture,
                // so commas become dots for the SQL literal.
                query.AppendLine(" (" + codEmpresas.ToString() + ", " + item.Cod.ToString() + "," + item.Quantidade.ToString().Replace(",", ".") + ");");
            }

            // MovimentoGeral holds every qualifying purchase item with running quantity sums per
            // product. Items are ordered by code descending, so the newest items are counted
            // first.
            query.AppendLine("With MovimentoGeral as (");
            query.AppendLine(" Select nt.CodEmpresas ");
            query.AppendLine(", it.CodProdutos ");
            if (filtros.Layout.Equals(Enumerados.LayoutDemonstrativoCreditosSTDecreto56541.ECac))
            {
                query.AppendLine(", emp.Descricao AS DescricaoEmpresa ");
                query.AppendLine(", CASE WHEN LEN(ISNULL(emp.CNPJ,'')) > 11 ");
                query.AppendLine("\t\tTHEN dbo.FUN_FormataCPFCNPJ(emp.CNPJ) ");
                query.AppendLine("\t\tELSE dbo.FUN_FormataCPFCNPJ(emp.CPF) ");
                query.AppendLine("  END AS CpfCnpjEmpresa ");
                query.AppendLine(", prod.Descricao AS DescricaoProduto");
                query.AppendLine(", prod.NCM AS NCMProduto");
                query.AppendLine(", it.ItemSequencia AS NumeroItem");
            }
            query.AppendLine(", nt.DataEmissao ");
            query.AppendLine(", isnull(nt.NFeID, '') as ChaveID ");
            query.AppendLine(", nt.NumeroNota ");
            query.AppendLine(", it.QuantidadeLiquida as Quantidade ");
            query.AppendLine(", isnull(it.ValorICM,0) as ValorICM ");
            query.AppendLine(", isnull(it.ValorSubstituicaoTributaria,0) as ValorSubstituicaoTributaria ");
            query.AppendLine(", it.Cod as CodNotasItens ");
            query.AppendLine(", nt.CodClientes ");
            query.AppendLine(", cli.Descricao as Cliente ");
            // SomaAnteriorQuantidade sums the quantities of all newer items of the same product,
            // excluding this one. It is 0 for the newest item.
            query.AppendLine(", isnull(sum(it.QuantidadeLiquida) over(partition by it.CodProdutos order by it.cod Desc");
            query.AppendLine("                                 rows between UNBOUNDED PRECEDING and 1 preceding),0) as SomaAnteriorQuantidade");
            // SomaQuantidade is the running total including this item. For quantities 6, 5 and 3
            // (newest first) it is 6, 11 and 14, while SomaAnteriorQuantidade is 0, 6 and 11.
            query.AppendLine(", sum(it.QuantidadeLiquida) over(partition by it.CodProdutos order by it.cod desc) as SomaQuantidade");

            query.AppendLine(" From ");
            query.AppendLine("\t  (Select i.Cod, i.CodProdutos, i.CodNotas, i.QuantidadeLiquida, i.ItemSequencia ");
            // For CRT 2 or 3 each unit value has a fallback chain. ICMS uses the item value per
            // unit, then the entry-tax value, then the amount retained on purchase. The retained
            // amount is divided by quantity only when the supplier's setting is 0; otherwise it is
            // taken as a per-unit figure already.
            if (crtEmpresas == 2 || crtEmpresas == 3)
            {
                query.AppendLine("\t   ,Case When i.ValorICM > 0 Then ");
                query.AppendLine("             cast((i.ValorICM / i.QuantidadeLiquida) as decimal(20,2)) ");
                query.AppendLine("\t    Else ");
                query.AppendLine("\t\t     Case when imp.ValorICMS > 0 Then ");
                query.AppendLine("                cast((imp.ValorICMS / i.QuantidadeLiquida) as decimal(20,2)) ");
                query.AppendLine("             Else  ");
                query.AppendLine("                  cast( ");
                query.AppendLine("                        Case When c.FormaValorICMSSTRetidoAnteriormenteXMLFornecedor = 0 Then");
                query.AppendLine("                             (i.ValorICMSRetidoCompra / i.QuantidadeLiquida) ");
                query.AppendLine("                        Else ");
                query.AppendLine("                              i.ValorICMSRetidoCompra ");
                query.AppendLine("                        End");
                query.AppendLine("                  as decimal(20,2)) ");
                query.AppendLine("             End ");
                query.AppendLine("\t\tEnd as ValorICM ");
                // ST follows the same pattern, with one extra last step: the purchase ST guide
                // value per unit.
                query.AppendLine("\t   ,Case When i.ValorSubstituicaoTributaria > 0 Then ");
                query.AppendLine("             cast((i.ValorSubstituicaoTributaria / i.QuantidadeLiquida) as decimal(20,2)) ");
                query.AppendLine("\t    Else  ");
                query.AppendLine("\t\t\t Case When imp.ValorICMSST > 0 Then ");
                query.AppendLine("\t              cast((imp.ValorICMSST / i.QuantidadeLiquida) as decimal(20,2)) ");
                query.AppendLine("\t         Else ");
                query.AppendLine("\t\t\t   \t  Case When i.ValorSubstituicaoTributariaRetidoCompra > 0 Then ");
                query.AppendLine("\t                   cast(");
                query.AppendLine("                             Case When c.FormaValorICMSSTRetidoAnteriormenteXMLFornecedor = 0 Then");
                query.AppendLine("                                  (i.ValorSubstituicaoTributariaRetidoCompra / i.QuantidadeLiquida)");
                query.AppendLine("                             Else ");
                query.AppendLine("                                   i.ValorSubstituicaoTributariaRetidoCompra ");
                query.AppendLine("                             End ");
                query.AppendLine("\t\t\t\t\t\t as decimal(20,2)) ");
                query.AppendLine("\t              Else ");
                query.AppendLine("\t                   cast((i.ValorGuiaSTCompra / i.QuantidadeLiquida) as decimal(20,2)) ");
                query.AppendLine("                  End ");
                query.AppendLine("\t\t\t End ");
                query.AppendLine("        End as ValorSubstituicaoTributaria ");
            }
            else
            {
                // For other CRT values the ICMS credit is always 0. ST comes from the item value
                // or the entry-tax value, each per unit, or else 0.
                query.AppendLine("\t   ,0.00 as valoricm ");
                query.AppendLine("\t   ,Case When i.ValorSubstituicaoTributaria > 0 Then");
                query.AppendLine("             (i.ValorSubstituicaoTributaria / i.QuantidadeLiquida) ");
                query.AppendLine("        Else  ");
                query.AppendLine("\t\t\t Case When imp.ValorICMSST > 0 Then");
                query.AppendLine("                  cast((imp.ValorICMSST / i.QuantidadeLiquida) as decimal(20,2))");
                query.AppendLine("             Else ");
                query.AppendLine("                 0 ");
                query.AppendLine("             End");
                query.AppendLine("        End as ValorSubstituicaoTributaria ");
            }
            query.AppendLine("       From TAB_NotasItens i ");
            query.AppendLine("       Inner Join TAB_Notas n on n.Cod = i.CodNotas ");
            query.AppendLine("       Inner Join TAB_Clientes c on c.Cod = n.CodClientes ");
            // The left join keeps items with no entry-tax row; their imp values are null, so those
            // Case tests fall through to the next source.
            query.AppendLine("       Left join TAB_NotasItensImpostosEntrada imp on imp.CodNotasItens = i.Cod) ");
            query.AppendLine(" it ");
            query.AppendLine(" Inner Join TAB_Notas nt on it.CodNotas = nt.Cod");
            query.AppendLine(" Inner Join TAB_Clientes cli on cli.Cod = nt.CodClientes ");
            query.AppendLine(" Inner Join TAB_NaturezaOperacao nat on nat.Cod = nt.CodNaturezaOperacao");
            if (filtros.Layout.Equals(Enumerados.LayoutDemonstrativoCreditosSTDecreto56541.ECac))
            {
                query.AppendLine(" Inner Join TAB_Produtos prod on prod.Cod = it.CodProdutos");
                query.AppendLine(" Inner Join TAB_Empresas emp on emp.Cod = nt.CodEmpresas");
            }

            // Only the company's notes dated on or before the report date that are purchase
            // operations, not returns, and in status 'N'.
            query.AppendLine(" Where nt.CodEmpresas = " + codEmpresas.ToString());
            // The date text from Data() is parsed with style 103, day/month/year.
            query.AppendLine(" And nt.DataEmissao <= convert(datetime,'" + data.Data() + "',103)");
            query.AppendLine(" And (nat.CompraMercadorias = 1 And nat.DevolucaoNotaOrigem = 0)");
            query.AppendLine(" And nt.Situacao = 'N' ");
            // The codes of all stocked products, joined by commas for the IN list. On the
            // CarregaInventario path the product list always has at least one entry.
            string produtos = string.Empty;

            foreach (int cod in produtosEstoque.Select(x => x.Cod))
            {
                if (!string.IsNullOrEmpty(produtos))
                {
                    produtos += ",";
                }
                produtos += cod.ToString();
            }
            query.AppendLine(" And it.CodProdutos in (" + produtos + ")");
            query.AppendLine(") ");
            query.AppendLine(" Select CodEmpresas ");
            if (filtros.Layout.Equals(Enumerados.LayoutDemonstrativoCreditosSTDecreto56541.ECac))
            {
                query.AppendLine(", DescricaoEmpresa ");
                query.AppendLine(", CpfCnpjEmpresa ");
                query.AppendLine(", DescricaoProduto");
                query.AppendLine(", NCMProduto");
                query.AppendLine(", NumeroItem");
            }
            query.AppendLine(", CodProdutos ");
            query.AppendLine(", NumeroNota ");
            query.AppendLine(", DataEmissao ");
            query.AppendLine(", ChaveID ");
            query.AppendLine(", Quantidade ");
            // This caps the quantity used at the stock quantity from #tmpComprasProdutos. For
            // example, with stock 10 and items of 6, 5 and 3 (newest code first), the used
            // quantities are 6, then 10 - 6 = 4, and the third item is dropped by the Where below.
            query.AppendLine(", Case When isnull(SomaQuantidade,0) > (Select Quantidade From #tmpComprasProdutos tmp Where tmp.CodProdutos = mov.CodProdutos and tmp.CodEmpresas = mov.CodEmpresas) Then ");
            query.AppendLine("        (Select Quantidade From #tmpComprasProdutos tmp Where tmp.CodProdutos = mov.CodProdutos and tmp.CodEmpresas = mov.CodEmpresas) - SomaAnteriorQuantidade ");
            query.AppendLine("  Else");
            query.AppendLine("        isnull(SomaQuantidade, 0) - SomaAnteriorQuantidade ");
            query.AppendLine("  End as QuantidadeUtilizada ");
            query.AppendLine(", isnull(SomaQuantidade,0) as SomaQuantidade ");
            query.AppendLine(", ValorICM ");
            query.AppendLine(", ValorSubstituicaoTributaria ");
            query.AppendLine(", CodNotasItens ");
            query.AppendLine(", CodClientes ");
            query.AppendLine(", Cliente ");
            query.AppendLine(" From MovimentoGeral mov ");
            // An item is kept while the newer items before it have not yet filled the stock. With
            // stock 10 and sums before of 0, 6 and 11, only the first two items stay.
            query.AppendLine(" Where SomaAnteriorQuantidade < (Select Quantidade From #tmpComprasProdutos tmp Where tmp.CodProdutos = mov.CodProdutos and tmp.CodEmpresas = mov.CodEmpresas)");
            // Ordered by product and newest item first, matching the order
            // RetornaDemonstrativoCreditos attaches notes in.
            query.AppendLine(" Order by CodProdutos, CodNotasItens Desc ");

            // Columns map onto MV_DemonstrativoCreditosNotas properties by name. The ECac-only
            // columns are selected only when that layout is set.
            return _db.Database.SqlQuery<MV_DemonstrativoCreditosNotas>(query.ToString()).ToList();
        }

        /// <summary>
        /// Adds a caption for each filter that is set, in the order company, date, NCMs, CESTs, for
        /// the Filtro subreport.
        /// </summary>
        void MontaFiltros()
        {
            if (filtros.CodEmpresas > 0) _filtros.Add(new Filtro("Empresa:", filtros.Empresa));
            if (filtros.Data != null) _filtros.Add(new Filtro("Data:", ((DateTime)filtros.Data).Data()));
            if (filtros.NCMs.Count > 0) _filtros.Add(new Filtro("NCM:", string.Join(",", filtros.NCMs.ToList())));
            if (filtros.CESTs.Count > 0) _filtros.Add(new Filtro("CEST:", string.Join(",", filtros.CESTs.ToList())));
        }

        /// <summary>
        /// The report calls this once for each subreport instance it renders; each call supplies
        /// that instance's data source by subreport name.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "Filtro")
            {
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", _filtros));
            }
            else if (e.ReportPath == "MV_DemonstrativoCreditosNotas")
            {
                // The first subreport parameter carries the product code of the row being
                // rendered, and that row's notes are looked up by it. If no row has that code, the
                // data source gets null.
                int codProdutos = e.Parameters[0].Values[0].Int();
                demonstrativoCreditosNotas = demonstrativoCreditos.Where(x => x.CodProdutos == codProdutos).Select(x => x.Notas.ToList()).FirstOrDefault();
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_DemonstrativoCreditosNotas", demonstrativoCreditosNotas));
            }
        }
    }
}
