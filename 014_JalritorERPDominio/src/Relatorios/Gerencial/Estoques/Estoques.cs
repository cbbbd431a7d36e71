/*
 * Builds SQL fragments and lookup tables for stock management reports from a shared database
 * context. MontaFiltroPesquisaQualquer turns free search text into a parenthesised condition and
 * appends it to a caller's WHERE clause. That condition matches the product's stock-location text,
 * any of several product columns, or barcode matches. GerarTabelaTipoEstoque reads the configured
 * stock type names into a two-column code/description table. Both methods run their queries
 * through the same context held by the instance.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Estoques
{
    public class Estoques
    {
        /// <summary>
        /// Database context shared by every query in this class and handed to the barcode and stock
        /// helpers, so they all work against the same context.
        /// </summary>
        Repositorio.DataBaseEntities _db = null;

        /// <summary>
        /// Uses the caller's context when one is given, so the caller keeps control of it;
        /// otherwise creates a private one.
        /// </summary>
        public Estoques(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new Repositorio.DataBaseEntities();
        }

        /// <summary>
        /// Appends "And ( … )" to sql. The appended condition relies on aliasProduto naming the
        /// product table and aliasMarca naming a joined brand table in the caller's query.
        /// mvFiltros.FiltroPesquisa must be non-null.
        /// </summary>
        public void MontaFiltroPesquisaQualquer(ref System.Text.StringBuilder sql, ModelView.MV_Filtros mvFiltros, string aliasProduto = "p", string aliasMarca = "marca")
        {
            System.Text.StringBuilder CondicoesFiltroPesquisa = new System.Text.StringBuilder();

            // Single quotes are doubled before the words are placed inside quoted LIKE patterns.
            // Splitting on single spaces means two consecutive spaces produce an empty word, whose
            // pattern '%%' matches any non-null value.
            List<string> palavras = mvFiltros.FiltroPesquisa.Replace("'", "''").Split(' ').ToList();

            // Each column gets its own parenthesised group in which every word must appear (AND),
            // and the groups are joined by OR. For example, "abc 12" gives (p.Cod Like '%abc%' And
            // p.Cod Like '%12%') OR (p.Descricao like '%abc%' And …) and so on.
            CondicoesFiltroPesquisa.AppendLine(" ( ");
            for (int i = 0; i <= palavras.Count - 1; i++)
            {
                if (i > 0)
                    CondicoesFiltroPesquisa.AppendLine(" And ");

                CondicoesFiltroPesquisa.AppendLine(" " + aliasProduto + ".Cod Like '%" + palavras[i] + "%' ");
            }
            CondicoesFiltroPesquisa.AppendLine(" ) OR (");
            for (int i = 0; i <= palavras.Count - 1; i++)
            {
                if (i > 0)
                    CondicoesFiltroPesquisa.AppendLine(" And ");

                CondicoesFiltroPesquisa.AppendLine(" " + aliasProduto + ".Descricao like '%" + palavras[i] + "%' ");
            }
            CondicoesFiltroPesquisa.AppendLine(" ) OR (");
            for (int i = 0; i <= palavras.Count - 1; i++)
            {
                if (i > 0)
                    CondicoesFiltroPesquisa.AppendLine(" And ");

                CondicoesFiltroPesquisa.AppendLine(" " + aliasProduto + ".DescricaoReduzida like '%" + palavras[i] + "%' ");
            }
            CondicoesFiltroPesquisa.AppendLine(" ) OR (");
            for (int i = 0; i <= palavras.Count - 1; i++)
            {
                if (i > 0)
                    CondicoesFiltroPesquisa.AppendLine(" And ");

                // The brand may be missing from an outer join, so a NULL description is turned
                // into '' before matching.
                CondicoesFiltroPesquisa.AppendLine(" isnull(" + aliasMarca + ".Descricao,'') like '%" + palavras[i] + "%' ");
            }
            CondicoesFiltroPesquisa.AppendLine(" ) OR (");
            for (int i = 0; i <= palavras.Count - 1; i++)
            {
                if (i > 0)
                    CondicoesFiltroPesquisa.AppendLine(" And ");

                CondicoesFiltroPesquisa.AppendLine(" " + aliasProduto + ".Referencia like '%" + palavras[i] + "%' ");
            }
            CondicoesFiltroPesquisa.AppendLine(" ) OR (");
            for (int i = 0; i <= palavras.Count - 1; i++)
            {
                if (i > 0)
                    CondicoesFiltroPesquisa.AppendLine(" And ");

                CondicoesFiltroPesquisa.AppendLine(" " + aliasProduto + ".Texto like '%" + palavras[i] + "%' ");
            }
            CondicoesFiltroPesquisa.AppendLine(" ) OR (");
            for (int i = 0; i <= palavras.Count - 1; i++)
            {
                if (i > 0)
                    CondicoesFiltroPesquisa.AppendLine(" And ");

                CondicoesFiltroPesquisa.AppendLine(" " + aliasProduto + ".Observacoes like '%" + palavras[i] + "%' ");
            }
            CondicoesFiltroPesquisa.AppendLine(" ) OR (");
            for (int i = 0; i <= palavras.Count - 1; i++)
            {
                if (i > 0)
                    CondicoesFiltroPesquisa.AppendLine(" And ");

                CondicoesFiltroPesquisa.AppendLine(" " + aliasProduto + ".NCM like '%" + palavras[i] + "%' ");
            }
            CondicoesFiltroPesquisa.AppendLine(" ) OR (");
            for (int i = 0; i <= palavras.Count - 1; i++)
            {
                if (i > 0)
                    CondicoesFiltroPesquisa.AppendLine(" And ");

                CondicoesFiltroPesquisa.AppendLine(" " + aliasProduto + ".GrupoSimilaridade like '%" + palavras[i] + "%' ");
            }
            CondicoesFiltroPesquisa.AppendLine(" ) OR (");
            for (int i = 0; i <= palavras.Count - 1; i++)
            {
                if (i > 0)
                    CondicoesFiltroPesquisa.AppendLine(" And ");

                CondicoesFiltroPesquisa.AppendLine(" " + aliasProduto + ".PrincipioAtivo like '%" + palavras[i] + "%' ");
            }
            // Closes the last column group. The extra ") " at the end of the condition balances a
            // parenthesis that is opened in the final sql line.
            CondicoesFiltroPesquisa.AppendLine(" ) ");

            ///Códigos de barras
            List<RegrasDeNegocio.Produto.Entidades.ProdutoCodigoBarras> produtosBarras = new RegrasDeNegocio.Produto.ConsultaProdutoCodigoBarras(_db).GetProdutos(mvFiltros.FiltroPesquisa, false, false, false, true, false, false);
            // The IN clause is added only when barcode matches exist, because an empty IN () list
            // would be invalid SQL.
            if (produtosBarras != null && produtosBarras.Count > 0)
            {
                CondicoesFiltroPesquisa.AppendLine(" Or (");

                // Matches products whose Cod appears among the barcode lookup results for the
                // whole, unsplit search text.
                CondicoesFiltroPesquisa.AppendLine(" " + aliasProduto + ".Cod in (" + string.Join(",", produtosBarras.Select(x => x.Cod).ToList()) + ")");

                CondicoesFiltroPesquisa.AppendLine(" )");
            }

            CondicoesFiltroPesquisa.AppendLine(") ");

            // Together with the closing parentheses below, this produces And ( (stock-location
            // like '%text%') OR (column groups…) [OR (Cod in …)] ).
            sql.AppendLine("And (( ");
            // AliasProduto is the column the stock-location SQL is built around, so the subquery
            // refers to the outer query's current product.
            var filtros = new RegrasDeNegocio.Produto.Estoque.Entidades.MV_FiltrosConsultas
            {
                AliasGrupo = "",
                AliasProduto = aliasProduto + ".Cod",
                CodEmpresas = mvFiltros.CodEmpresas,
                CodOrdensServicosNewEX = "",
                CodPedidosItensEX = "",
                CodPreVendaEX = "",
                DesconsiderarEmpresasConfiguradorGeral = false,
                Formula = "",
                Mobile = false,
                RemoveParentesesCodEmpresasEstoqueAtual = false,
                TipoEstoque = (int)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque
            };
            // The stock-location expression is compared against the full search text rather than
            // against the individual words.
            sql.AppendLine(" (SELECT " + new RegrasDeNegocio.Produto.Estoque.Estoque(_db).LocalEstoqueSQL(filtros) + ") like '%" + mvFiltros.FiltroPesquisa.Replace("'", "''") + "%') OR " + CondicoesFiltroPesquisa.ToString() + " ");
        }

        /// <summary>
        /// Returns one row per non-blank stock type name, with Cod set to that type's slot number
        /// from 1 to 15.
        /// </summary>
        public DataTable GerarTabelaTipoEstoque()
        {
            System.Text.StringBuilder sql = new System.Text.StringBuilder();

            sql.AppendLine("");
            // isnull turns empty slots into '', so the loop below can skip them with a single
            // blank check.
            sql.AppendLine(" Select isnull(TipoEstoque1,'') as TipoEstoque1, ");
            sql.AppendLine(" isnull(TipoEstoque2,'') as TipoEstoque2, ");
            sql.AppendLine(" isnull(TipoEstoque3,'') as TipoEstoque3, ");
            sql.AppendLine(" isnull(TipoEstoque4,'') as TipoEstoque4, ");
            sql.AppendLine(" isnull(TipoEstoque5,'') as TipoEstoque5, ");
            sql.AppendLine(" isnull(TipoEstoque6,'') as TipoEstoque6, ");
            sql.AppendLine(" isnull(TipoEstoque7,'') as TipoEstoque7, ");
            sql.AppendLine(" isnull(TipoEstoque8,'') as TipoEstoque8, ");
            sql.AppendLine(" isnull(TipoEstoque9,'') as TipoEstoque9, ");
            sql.AppendLine(" isnull(TipoEstoque10,'') as TipoEstoque10, ");
            sql.AppendLine(" isnull(TipoEstoque11,'') as TipoEstoque11, ");
            sql.AppendLine(" isnull(TipoEstoque12,'') as TipoEstoque12, ");
            sql.AppendLine(" isnull(TipoEstoque13,'') as TipoEstoque13, ");
            sql.AppendLine(" isnull(TipoEstoque14,'') as TipoEstoque14, ");
            sql.AppendLine(" isnull(TipoEstoque15,'') as TipoEstoque15 ");
            sql.AppendLine(" From TAB_ConfiguradorGeral ");

            DataTable dt = new DataTable();
            DataTable dtTipoEstoque = new DataTable();
            dt = _db.GerarTabela(sql.ToString(), "tab");

            dtTipoEstoque.Columns.Add("Cod");
            dtTipoEstoque.Columns.Add("Descricao");

            // Only the first configuration row is read. When the table has no rows, the result has
            // columns but no rows.
            for (int i = 1; i <= 15; i++)
            {
                if (dt.Rows.Count > 0 && !(string.IsNullOrWhiteSpace(dt.Rows[0][string.Format("TipoEstoque{0}", i)].ToString())))
                {
                    DataRow dr = dtTipoEstoque.NewRow();

                    dr["Descricao"] = dt.Rows[0][string.Format("TipoEstoque{0}", i)];
                    // Cod keeps the slot number instead of a running count, so gaps remain. For
                    // example, if only slots 1 and 3 are named, the rows have Cod 1 and 3.
                    dr["Cod"] = i;

                    dtTipoEstoque.Rows.Add(dr);
                }
            }

            // The source table is disposed once its values have been copied into the new rows.
            dt.Dispose();

            return dtTipoEstoque;
        }


    }
}
