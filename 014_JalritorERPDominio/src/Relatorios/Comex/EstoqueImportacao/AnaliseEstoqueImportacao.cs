/*
 * Builds the import stock analysis report. GerarRelatorio first validates the filters, then runs
 * one hand-built SQL query and finally fills the printed filter lines; validation failures throw
 * before any query is sent. For each product and process status, the query returns the quantity in
 * import processes, the purchases and sales from normal invoices in the chosen period, and the
 * current and available stock. The rows are bound to one of two report layouts chosen by
 * TipoAnalise, and the report gets wider for each distinct status in the result.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Web.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Relatorios.Comex.EstoqueImportacao.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Comex.EstoqueImportacao
{
    public class AnaliseEstoqueImportacao
    {
        /// <summary>
        /// Panel that Gerar renders into.
        /// </summary>
        private UpdatePanel upp;
        /// <summary>
        /// Context used both to run the SQL and to read SessionUser for the logo and the
        /// client-specific purchase rule.
        /// </summary>
        private DataBaseEntities _db = null;
        /// <summary>
        /// Result rows; each row is one product in one process status.
        /// </summary>
        List<MV_GrupoSimilaridadeProduto> grupoSimilaridadeProdutos;
        private FiltrosEstoqueImportacao filtros;
        /// <summary>
        /// Lines for the "Filtro" subreport, appended by CarregaFiltros.
        /// </summary>
        private List<Filtro> listFiltro;

        /// <summary>
        /// Construtor
        /// </summary>
        public AnaliseEstoqueImportacao(UpdatePanel upp, DataBaseEntities db = null)
        {
            // A context passed by the caller is reused; otherwise a new one is created.
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
            this.upp = upp;
            this.listFiltro = new List<Filtro>();
        }

        /// <summary>
        /// Gerar relatorio
        /// </summary>
        /// <param name="filtros"></param>
        public void Gerar(FiltrosEstoqueImportacao filtros)
        {
            // Both public entry points go through GerarRelatorio, so validation and the query
            // behave the same for rendering and for byte output.
            GerarRelatorio(filtros).Gerar(this.upp);
        }

        public byte[] GerarBytes(FiltrosEstoqueImportacao filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }

        public ReportViewer GerarRelatorio(FiltrosEstoqueImportacao filtros)
        {
            // The order is fixed: filters are stored, then validated, so CarregarDados never runs
            // with empty company or stock-type lists; the filter lines are built last.
            this.filtros = filtros;
            ValidaFiltros();
            this.grupoSimilaridadeProdutos = CarregarDados();
            CarregaFiltros();

            ReportViewer report = new ReportViewer();
            // A TipoAnalise of "0" selects the similarity-group layout; any other value, including
            // null, selects the product layout.
            report.ReportDefinition = (this.filtros.TipoAnalise == "0"
                ? Rec_AnaliseEstoqueImportacao.RL_AnaliseEstoqueImportacaoGrupoSimilaridade
                : Rec_AnaliseEstoqueImportacao.RL_AnaliseEstoqueImportacaoProduto);
            report.ReportDataSource.Add(new ReportDataSource("MV_GrupoSimilaridadeProduto", grupoSimilaridadeProdutos));
            report.SubreportDefinition.Add(new SubreportDefinition("Filtro", Rec_Filtro.Filtro));
            report.SubreportProcessing = new Microsoft.Reporting.WebForms.SubreportProcessingEventHandler(LocalReport_SubreportProcessing);
            report.ModoImpressao = filtros.ModoImpressao;
            report.CodEmpresaLogo = ConversorHelper.Int(_db.SessionUser.CodEmpresa) > 0 ? ConversorHelper.Int(_db.SessionUser.CodEmpresa) : 1;

            // Distinct status descriptions in the result, used to size the report. Each status
            // needs 3 extra width units; with 2 statuses, the group layout is 16.6 + 6 = 22.6 and
            // the product layout is 28 + 6 = 34.
            List<string> listStatus = grupoSimilaridadeProdutos
                .Select(x => x.Status)
                .Distinct().ToList();
            if (this.filtros.TipoAnalise == "0")
                report.Width = (decimal)16.6 + ((decimal)3 * listStatus.Count);
            else
                report.Width = 28 + ((decimal)3 * listStatus.Count);

            return report;
        }

        private List<MV_GrupoSimilaridadeProduto> CarregarDados()
        {
            // Holds only @GrupoSimilaridade; the other filter values are written straight into the
            // SQL text.
            List<object> parametros = new List<object>();
            StringBuilder sb = new StringBuilder(2500);
            sb.Clear();

            // The CTE collects items from invoices with Situacao 'N' in the selected companies and
            // period, along with the purchase and sale flags of each invoice's nature of operation
            // (null flags become 0).
            sb.AppendLine(" With cte_NotasItens as ");
            sb.AppendLine(" (");
            sb.AppendLine("   Select n.DataEmissao,");
            sb.AppendLine("          i.CodProdutos,");
            sb.AppendLine("          i.QuantidadeLiquida,");
            sb.AppendLine("          isnull(op.CompraMercadorias,0) as CompraMercadorias,");
            sb.AppendLine("          isnull(op.VendaMercadorias,0) as VendaMercadorias,");
            sb.AppendLine("          n.CodNaturezaOperacao");
            sb.AppendLine("   From TAB_Notas n ");
            sb.AppendLine("        Inner Join TAB_NotasItens i on n.cod = i.CodNotas ");
            sb.AppendLine("        Inner Join TAB_Produtos p on p.Cod = i.CodProdutos ");
            sb.AppendLine("        Inner Join TAB_NaturezaOperacao op on n.CodNaturezaOperacao = op.Cod ");
            sb.AppendLine("   Where n.Situacao = 'N' ");
            // ValidaFiltros guarantees at least one company, so the IN list is never empty.
            sb.AppendLine("        And n.CodEmpresas in (" + String.Join(",", filtros.CodEmpresas.ToArray()) + ") ");
            // Style 103 parses the date as day/month/year, so FormatHelper's output has to be in
            // that order for both bounds.
            sb.AppendLine("        And n.DataEmissao >= convert(datetime,'" + FormatHelper.Data(filtros.DataInicial, FormatHelper.FormatData.Data) + "',103) ");
            sb.AppendLine("        And n.DataEmissao <= convert(datetime,'" + FormatHelper.Data(filtros.DataFinal, FormatHelper.FormatData.Data) + "',103) ");
            sb.AppendLine(" )");

            sb.AppendLine("Select isnull(prod.GrupoSimilaridade, '') as GrupoSimilaridade, ");
            sb.AppendLine("       prod.Cod as CodProdutos, ");
            sb.AppendLine("       prod.Descricao as Produto, ");
            sb.AppendLine("       marca.Descricao as Marca, ");
            sb.AppendLine("       sta.Descricao as Status, ");
            // Sums the product quantities across the import processes in each product-and-status
            // group; a null quantity counts as 0.
            sb.AppendLine("       sum(isnull(prcprod.Quantidade, 0)) as QuantidadeProcessos, ");

            sb.AppendLine("       isnull((Select Sum (cte1.QuantidadeLiquida) ");
            sb.AppendLine("               From cte_NotasItens cte1 ");
            // For session client code 1813, purchases are the invoice items whose nature of
            // operation is 38, 63 or 68; for every other client, they are the items flagged
            // CompraMercadorias = 1.
            if (_db.SessionUser.CodigoCliente == 1813)
                sb.AppendLine("           Where cte1.CodNaturezaOperacao In (38, 63, 68) ");
            else
                sb.AppendLine("           Where cte1.CompraMercadorias = 1 ");
            sb.AppendLine("               And cte1.CodProdutos = prod.Cod ");
            // A product with no matching invoice item gets 0 instead of null.
            sb.AppendLine("       ), 0) as QuantidadeCompras, ");

            sb.AppendLine("       isnull((Select Sum(cte1.QuantidadeLiquida) ");
            sb.AppendLine("               From cte_NotasItens cte1 ");
            sb.AppendLine("               Where cte1.CodProdutos = prod.Cod ");
            sb.AppendLine("               And cte1.VendaMercadorias = 1 ");
            sb.AppendLine("       ), 0) as QuantidadeVendas, ");

            // Both stock helpers return SQL text that is used as column expressions correlated on
            // prod.Cod, so each must produce a single value per row. Current stock is restricted
            // to the selected companies and stock types, and available stock only to the
            // companies.
            sb.AppendLine(new Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Estoque(_db).EstoqueAtualSQL(String.Join(",", filtros.CodEmpresas.ToArray()), String.Join(",", filtros.TipoEstoque.ToArray()), "prod.Cod", "", "", true, "", "", "", false, false) + " as QuantidadeEstoque,");
            sb.AppendLine(new Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.EstoqueDisponivel(_db).QuerySQL(String.Join(",", filtros.CodEmpresas.ToArray()), "prod.Cod", "", "", true, false, "", "") + " as QuantidadeDisponivel");

            sb.AppendLine(" From TAB_ComexProcessos prc ");
            sb.AppendLine("      Inner Join TAB_ComexProcessosProdutos prcprod on prcprod.CodComexProcessos = prc.Cod ");
            sb.AppendLine("      Inner Join TAB_ComexProcessosStatus sta on sta.cod = prc.CodComexProcessosStatus ");
            sb.AppendLine("      Inner Join TAB_Produtos prod on prcprod.CodProdutos = prod.Cod ");
            sb.AppendLine("      Inner Join TAB_ProdutosMarcas marca on marca.cod = prod.CodProdutosMarcas ");
            // Starting with 1=1 lets every optional filter below begin with And, whichever of them
            // are present.
            sb.AppendLine("      Where 1=1 ");

            if (filtros.CodProdutosGrupos.Count > 0)
                sb.AppendLine("  And prod.CodProdutosGrupos in (" + String.Join(",", filtros.CodProdutosGrupos.ToArray()) + ") ");
            if (filtros.CodProcessosStatus.Count > 0)
                sb.AppendLine("  And prc.CodComexProcessosStatus IN (" + String.Join(",", filtros.CodProcessosStatus.ToArray()) + ") ");
            if (!String.IsNullOrWhiteSpace(filtros.GrupoSimilaridade))
            {
                // The similarity group is matched as a substring and is sent as a SqlParameter
                // instead of being concatenated.
                sb.AppendLine("  And prod.GrupoSimilaridade like '%' + @GrupoSimilaridade + '%'");
                parametros.Add(new SqlParameter("@GrupoSimilaridade", filtros.GrupoSimilaridade));
            }
            if(filtros.ProdutosMarca.Count > 0)
                sb.AppendLine("  And prod.CodProdutosMarcas IN (" + String.Join(",", filtros.CodProdutosMarca.ToArray()) + " )");
            
            // Grouping by the status code and description splits a product into one row per
            // process status; the report width depends on this.
            sb.AppendLine(" Group By prod.GrupoSimilaridade, ");
            sb.AppendLine("          prod.Cod, ");
            sb.AppendLine("          prod.descricao, ");
            sb.AppendLine("          marca.Descricao, ");
            sb.AppendLine("          prc.CodComexProcessosStatus, ");
            sb.AppendLine("          sta.Descricao ");
            sb.AppendLine(" Order By prod.GrupoSimilaridade ");

            // SqlQuery maps result columns to MV_GrupoSimilaridadeProduto properties by name, so
            // the SQL aliases must match those property names. ToList runs the query.
            IQueryable<MV_GrupoSimilaridadeProduto> rs = _db.Database.SqlQuery<MV_GrupoSimilaridadeProduto>(sb.ToString(), parametros.ToArray()).AsQueryable();
            return rs.ToList();
        }

        private void CarregaFiltros()
        {
            // Company, stock type, period and analysis type are always printed, because
            // ValidaFiltros has already required the first three.
            listFiltro.Add(new Filtro("Empresa:", String.Join(", ", filtros.Empresas.ToArray())));
            listFiltro.Add(new Filtro("Tipo de Estoque:", String.Join(", ", filtros.TipoEstoqueDescricao.ToArray())));
            listFiltro.Add(new Filtro("Período:", FormatHelper.Data(filtros.DataInicial, FormatHelper.FormatData.Data) + " a " + FormatHelper.Data(filtros.DataFinal, FormatHelper.FormatData.Data)));
            listFiltro.Add(new Filtro("Tipo de Análise:", (filtros.TipoAnalise == "0") 
                ? "Grupo de Similaridade" 
                : "Produto"));

            // Optional lines appear only when the matching filter was applied to the query, except
            // for the brand line, which follows the brand description list.
            if (filtros.CodProdutosGrupos.Count > 0)
                listFiltro.Add(new Filtro("Grupo de Produto:", String.Join(", ", filtros.ProdutosGrupos.ToArray())));
            if (filtros.ProdutosMarca.Count > 0)
                listFiltro.Add(new Filtro("Marca:", String.Join(", ", filtros.ProdutosMarca.ToArray())));
            if (!String.IsNullOrWhiteSpace(filtros.GrupoSimilaridade))
                listFiltro.Add(new Filtro("Grupo Similaridade:", filtros.GrupoSimilaridade));
            if (filtros.CodProcessosStatus.Count > 0)
                listFiltro.Add(new Filtro("Status Processos:", String.Join(", ", filtros.ProcessosStatus.ToArray())));
        }

        private void ValidaFiltros()
        {
            // Null and empty lists are both rejected. Each exception names the offending property
            // through AttributeValidation and is flagged as a warning.
            if (filtros.CodEmpresas == null || filtros.CodEmpresas.Count == 0)
                throw new RegraDeNegocioException("Empresa não informada.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosEstoqueImportacao>(x => x.CodEmpresas), null)).asWarning();
            if (filtros.TipoEstoque == null || filtros.TipoEstoque.Count == 0)
                throw new RegraDeNegocioException("Tipo de estoque não informado.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosEstoqueImportacao>(x => x.TipoEstoque), null)).asWarning();
            // The dates are non-nullable, so DateTime.MinValue is the value treated as "not
            // informed".
            if (filtros.DataInicial == DateTime.MinValue)
                throw new RegraDeNegocioException("Data inicial não informada.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosEstoqueImportacao>(x => x.DataInicial), null)).asWarning();
            if (filtros.DataFinal == DateTime.MinValue)
                throw new RegraDeNegocioException("data Final não informada.", new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosEstoqueImportacao>(x => x.DataFinal), null)).asWarning();
        }

        /// <summary>
        /// Indica os datasources para os subreports
        /// </summary>
        void LocalReport_SubreportProcessing(object sender, Microsoft.Reporting.WebForms.SubreportProcessingEventArgs e)
        {
            // Only the "Filtro" subreport receives data from this handler.
            if (e.ReportPath == "Filtro")
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", listFiltro));
        }

    }

    /// <summary>
    /// Screen filters for the stock analysis. The code lists go into the SQL, and the parallel
    /// description lists go only into the printed filter lines.
    /// </summary>
    public class FiltrosEstoqueImportacao
    {
        //--Combo Empresa
        public List<int> CodEmpresas { get; set; }
        public List<string> Empresas { get; set; }
        //--Combo tipo de estoque
        public List<int> TipoEstoque { get; set; }
        public List<string> TipoEstoqueDescricao { get; set; }
        //--Combo de grupo de produtos
        public List<int> CodProdutosGrupos { get; set; }
        public List<string> ProdutosGrupos { get; set; }
        //--Combo de marca
        public List<int> CodProdutosMarca { get; set; }
        public List<string> ProdutosMarca { get; set; }
        //--Grupo Similaridade
        public String GrupoSimilaridade { get; set; }
        //--Combo status processos
        public List<int> CodProcessosStatus { get; set; }
        public List<string> ProcessosStatus { get; set; }
        // Periodo
        public DateTime DataInicial { get; set; }
        /// <summary>
        /// Like DataInicial, an unset DataFinal stays at DateTime.MinValue, and ValidaFiltros
        /// rejects that value.
        /// </summary>
        public DateTime DataFinal { get; set; }

        //--Tipo de Análise(Radio Button)
        public String TipoAnalise { get; set; }
        //--Modo de Impressão(Radio Button)
        public ModoImpressao ModoImpressao { get; set; }
    }
}
