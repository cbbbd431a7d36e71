/*
 * Builds one raw SQL query over TAB_Produtos that returns, for each product, a price and a cost
 * from up to twelve price tables chosen in MV_Filtros. It runs the query through Entity
 * Framework's Database.SqlQuery and sorts the rows by the requested grid column. The filter object
 * supplies the table codes, the product, group and status conditions, and the print flag. Rows map
 * onto MV_PrecosInsumos by column alias, so the aliases Preco1..Preco12 and Custo1..Custo12 must
 * keep matching its property names.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.PrecosInsumos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Data.Entity;
using System.Linq;
using System.Text;
using Evvavex.Util;
using Telerik.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.PrecosInsumos
{
    public class ConsultarPrecosInsumos
    {

        private DataBaseEntities _db;

        /// <summary>
        /// Uses the caller's context when one is given, so the query can share it; otherwise it
        /// creates its own.
        /// </summary>
        public ConsultarPrecosInsumos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }



        public IQueryable<MV_PrecosInsumos> CarregarDados(MV_Filtros filtros, string ordem = "", GridSortOrder direcaoOrdem = GridSortOrder.Descending)
        {
            StringBuilder sb = new StringBuilder();

            sb.AppendLine(" SELECT ");
            sb.AppendLine("    prd.Cod as CodProdutos, ");
            sb.AppendLine("    prd.Descricao as Produto, ");
            sb.AppendLine("    prd.Ativo, ");

            // The label differs only by a leading " - " when printing.
            if (filtros.Impressao)
                sb.AppendLine("    ' - Inativo' as TextoInativo ");
            else
                sb.AppendLine("    'Inativo' as TextoInativo ");

            // Always emits exactly twelve Preco/Custo pairs so every result property gets a
            // column. For example, CodTabelas = [5, 8] fills slot 1 from type 5 and slot 2 from
            // type 8, and slots 3 to 12 become literal 0.0. Codes beyond the twelfth are ignored.
            for (int i = 0; i <= 11; i++)
            {
                var RefTab = i + 1;

                if (filtros.CodTabelas.Count - 1 >= i)
                {
                    // isnull turns a product with no row for this table into 0; TOP 1 keeps a
                    // single row.
                    sb.AppendLine(" , isnull(( ");
                    sb.AppendLine("            SELECT TOP 1 pe.Preco ");
                    sb.AppendLine("            FROM TAB_ProdutosPrecos pe ");
                    sb.AppendLine("            WHERE pe.CodProdutos = prd.Cod ");
                    sb.AppendLine("            AND pe.CodProdutosPrecosTipos = " + filtros.CodTabelas[i].ToString());
                    sb.AppendLine("  ), 0) as Preco" + RefTab.ToString());

                    sb.AppendLine(" , isnull(( ");
                    sb.AppendLine("            SELECT TOP 1 pe.Custo ");
                    sb.AppendLine("            FROM TAB_ProdutosPrecos pe ");
                    sb.AppendLine("            WHERE pe.CodProdutos = prd.Cod ");
                    sb.AppendLine("            AND pe.CodProdutosPrecosTipos = " + filtros.CodTabelas[i].ToString());
                    sb.AppendLine("  ), 0) as Custo" + RefTab.ToString());

                }
                else
                {
                    sb.AppendLine("   , 0.0 as Preco" + RefTab.ToString());
                    sb.AppendLine("   , 0.0 as Custo" + RefTab.ToString());
                }
            }

            sb.AppendLine(" FROM TAB_Produtos prd  ");
            // The always-true condition lets each optional filter below start with AND.
            sb.AppendLine(" WHERE 1 = 1 ");

            // Zero means no product filter.
            if (filtros.CodProdutos != 0)
                sb.AppendLine(" AND prd.Cod = " + filtros.CodProdutos.ToString());

            if (filtros.CodGrupos.Count > 0)
                sb.AppendLine(" AND prd.CodProdutosGrupos in ( " + String.Join(" ,", filtros.CodGrupos) + " ) ");

            // Zero means any status, 1 means active, and any other value means inactive.
            if (filtros.SituacaoProdutos != 0)
                sb.AppendLine(" AND prd.Ativo = " + (filtros.SituacaoProdutos == 1 ? "1" : "0"));

            // The SQL runs only when the result is enumerated. AsQueryable wraps the raw results,
            // so the ordering below is applied in memory, not in SQL.
            var query = _db.Database.SqlQuery<MV_PrecosInsumos>(sb.ToString()).AsQueryable();


            switch (ordem)
            {
                case "CodProdutos":

                    query = direcaoOrdem == GridSortOrder.Ascending ? query.OrderBy(x => x.CodProdutos) : query.OrderByDescending(x => x.CodProdutos);

                    break;

                case "Produto":

                    query = direcaoOrdem == GridSortOrder.Ascending ? query.OrderBy(x => x.Produto) : query.OrderByDescending(x => x.Produto);
                    break;
                default:

                    // An empty or unknown column sorts ascending by name and ignores direcaoOrdem.
                    query = query.OrderBy(x => x.Produto);
                    break;
            }


            return query;
        }



    }

}
