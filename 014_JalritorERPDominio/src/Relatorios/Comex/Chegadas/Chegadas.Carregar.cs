/*
 * Assembles one raw SQL statement for the arrivals data, appending a condition for each filter
 * that has a value, runs it through the context db and stores the result in the field chegadas.
 * Both result lists come from the same rows: the product lines and the distinct arrival dates that
 * form the calendar's columns.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using Jalritor.ERP.Dominio.Relatorios.Comex.Chegadas.ModelView;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Relatorios.Comex.Chegadas
{
    public sealed partial class Chegadas
    {
        /// <summary>
        /// Target of SqlQuery, which maps result columns onto these properties by name, so each
        /// alias in the SELECT must keep matching a property here.
        /// </summary>
        private class LinhaChegada
        {
            public string Similaridade { get; set; }
            public int Cod { get; set; }
            public string Produto { get; set; }
            public decimal Estoque { get; set; }
            public decimal Disponivel { get; set; }
            public DateTime? DataChegada { get; set; }
            public decimal Quantidade { get; set; }
        }

        /// <summary>
        /// The quantities arriving per product and arrival date in the import processes of the
        /// filter's companies, beside the product's stock and available stock. The screen also
        /// lists the products whose process has no arrival date yet (DataChegada stays
        /// DateTime.MinValue); the printed calendar, whose columns are the dates, leaves them out.
        /// </summary>
        private void CarregarChegadas(bool relatorio)
        {
            // Raised as a warning before any query is built; the company list is pasted into the
            // IN clause, and an empty list would leave invalid SQL.
            if (filtros.CodEmpresas == null || filtros.CodEmpresas.Count == 0)
                throw new RegraDeNegocioException("Empresa não informada.").asWarning();

            string empresas = string.Join(",", filtros.CodEmpresas);
            // When no stock types are chosen, type 1 is used for the stock column.
            string tiposEstoque = string.Join(",", (filtros.TipoEstoque != null && filtros.TipoEstoque.Count > 0) ? filtros.TipoEstoque : new List<int> { 1 });
            var parametros = new List<object>();
            var sb = new StringBuilder();
            sb.AppendLine("Select isnull(prod.GrupoSimilaridade, '') as Similaridade, prod.Cod, prod.Descricao as Produto, ");
            // Both stock columns are SQL fragments built by the stock rules and correlated to
            // prod.Cod, so each row shows that product's stock for the chosen companies.
            sb.AppendLine(new RegrasDeNegocio.Produto.Estoque.Estoque(db).EstoqueAtualSQL(empresas, tiposEstoque, "prod.Cod") + " as Estoque, ");
            sb.AppendLine(new RegrasDeNegocio.Produto.Estoque.EstoqueDisponivel(db).QuerySQL(empresas, "prod.Cod") + " as Disponivel, ");
            sb.AppendLine("       prc.DataChegada, sum(isnull(prcprod.Quantidade, 0)) as Quantidade ");
            sb.AppendLine(" From TAB_ComexProcessos prc ");
            sb.AppendLine("      Inner Join TAB_ComexProcessosProdutos prcprod on prcprod.CodComexProcessos = prc.Cod ");
            sb.AppendLine("      Inner Join TAB_Produtos prod on prod.Cod = prcprod.CodProdutos ");
            sb.AppendLine(" Where prc.CodEmpresas in (" + empresas + ") ");
            if (relatorio)
                sb.AppendLine("  And prc.DataChegada is not null ");
            // Dates go in as parameters; the end is moved to midnight after DataFinal and compared
            // with <, so the whole last day is included.
            if (filtros.DataInicial.HasValue)
            {
                sb.AppendLine("  And prc.DataChegada >= @DataInicial ");
                parametros.Add(new SqlParameter("@DataInicial", filtros.DataInicial.Value.Date));
            }
            if (filtros.DataFinal.HasValue)
            {
                sb.AppendLine("  And prc.DataChegada < @DataFinal ");
                parametros.Add(new SqlParameter("@DataFinal", filtros.DataFinal.Value.Date.AddDays(1)));
            }
            if (filtros.CodComexProcessosStatus != null && filtros.CodComexProcessosStatus.Count > 0)
                sb.AppendLine("  And prc.CodComexProcessosStatus in (" + string.Join(",", filtros.CodComexProcessosStatus) + ") ");
            // The typed text may appear anywhere in the group name, because the LIKE pattern wraps
            // it in %.
            if (!string.IsNullOrWhiteSpace(filtros.GrupoSimilaridade))
            {
                sb.AppendLine("  And prod.GrupoSimilaridade like '%' + @GrupoSimilaridade + '%' ");
                parametros.Add(new SqlParameter("@GrupoSimilaridade", filtros.GrupoSimilaridade));
            }
            // Gives one row per product and arrival date, summing the quantities of all processes
            // on that date; processes without a date form one group per product.
            sb.AppendLine(" Group By prod.GrupoSimilaridade, prod.Cod, prod.Descricao, prc.DataChegada ");

            var linhas = db.Database.SqlQuery<LinhaChegada>(sb.ToString(), parametros.ToArray()).ToList();

            // Rows are sorted by group, product and date, with undated rows first within a
            // product. The dates list drops undated rows and repeats, so it is empty when no row
            // has a date.
            chegadas = new MV_Chegadas
            {
                MV_ChegadasProdutosRelatorio = linhas
                    .OrderBy(x => x.Similaridade).ThenBy(x => x.Produto).ThenBy(x => x.DataChegada)
                    .Select(x => new MV_ChegadasProdutos
                    {
                        Similaridade = x.Similaridade,
                        Cod = x.Cod,
                        Produto = x.Produto,
                        Estoque = x.Estoque,
                        Disponivel = x.Disponivel,
                        DataChegada = x.DataChegada ?? DateTime.MinValue,
                        Quantidade = x.Quantidade
                    }).ToList(),
                MV_DatasChegadas = linhas.Where(x => x.DataChegada.HasValue).Select(x => x.DataChegada.Value.Date).Distinct().OrderBy(x => x)
                    .Select(x => new MV_DataChegada { DataChegada = x }).ToList()
            };
        }
    }
}
