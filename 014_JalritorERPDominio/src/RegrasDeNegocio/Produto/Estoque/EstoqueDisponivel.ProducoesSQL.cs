/*
 * Builds T-SQL scalar expressions, not full queries, for the production part of a product's
 * available stock; they are meant to be spliced into a larger SELECT. Each part is wrapped in
 * ISNULL(..., 0), so when no rows match the part yields 0. The company list and the product or
 * group expressions are concatenated into the text exactly as given, so they must be valid SQL in
 * the outer query's scope.
 */
using System.Text;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// Returns the planned output of open productions for the product minus the quantities that
        /// open productions consume of it as a component. For example, 50 being produced and 20
        /// reserved as a component elsewhere gives 30. Only productions with Situacao 'N', a status
        /// other than 1 and the matching status flag are counted, and each half checks a different
        /// flag.
        /// </summary>
        public string QueryProducoesSQL(string codEmpresas, string aliasProduto = "prod.Cod", string aliasGrupo = "")
        {
            StringBuilder formulaProducoes = new StringBuilder();

            formulaProducoes.Append("  ISNULL((SELECT ISNULL(SUM(produ1.Quantidade),0) as QUANTIDADE ");
            formulaProducoes.AppendLine("         FROM TAB_Producoes produ1 ");
            formulaProducoes.AppendLine("         INNER JOIN TAB_ProducoesStatus st1 on produ1.CodProducoesStatus = st1.Cod ");
            // With no group alias, the subquery is tied to the outer product column. With one, the
            // JOIN lines must come before the WHERE, and every product whose group NIVEL starts
            // with that value is summed.
            if (string.IsNullOrWhiteSpace(aliasGrupo))
                formulaProducoes.AppendLine(" WHERE produ1.CODPRODUTOS = " + aliasProduto);
            else
            {
                formulaProducoes.AppendLine(" INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = produ1.CODPRODUTOS ");
                formulaProducoes.AppendLine(" INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS ");
                formulaProducoes.AppendLine(" WHERE GRUP1.NIVEL LIKE " + aliasGrupo + " + '%' ");
            }
            formulaProducoes.AppendLine(" And produ1.Situacao = 'N' ");
            formulaProducoes.AppendLine(" And isnull(st1.AtualizarEstoqueDisponivelProdutoASerProduzido,0) = 1 ");
            formulaProducoes.AppendLine(" And produ1.CodProducoesStatus <> 1 ");
            // codEmpresas is inserted verbatim, so "1,2" gives IN (1,2). An empty string would
            // leave IN (), which SQL Server rejects.
            formulaProducoes.AppendLine(" And produ1.CODEMPRESAS in (" + codEmpresas + ")");
            formulaProducoes.AppendLine("), 0) ");

            formulaProducoes.Append(" - ISNULL((SELECT ISNULL(SUM(it1.Quantidade),0) as QUANTIDADE ");
            formulaProducoes.AppendLine(" FROM TAB_ProducoesComponentes it1 ");
            formulaProducoes.AppendLine(" INNER JOIN TAB_Producoes produ1 on produ1.Cod = it1.CodProducoes ");
            formulaProducoes.AppendLine(" INNER JOIN TAB_ProducoesStatus st1 on produ1.CodProducoesStatus = st1.Cod ");
            if (string.IsNullOrWhiteSpace(aliasGrupo))
                formulaProducoes.AppendLine(" WHERE it1.CODPRODUTOS = " + aliasProduto);
            else
            {
                formulaProducoes.AppendLine(" INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = it1.CODPRODUTOS ");
                formulaProducoes.AppendLine(" INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS ");
                formulaProducoes.AppendLine(" WHERE GRUP1.NIVEL LIKE " + aliasGrupo + " + '%' ");
            }
            formulaProducoes.AppendLine(" And produ1.Situacao = 'N' ");
            formulaProducoes.AppendLine(" And isnull(st1.AtualizarEstoqueDisponivelComponentes,0) = 1 ");
            formulaProducoes.AppendLine(" And produ1.CodProducoesStatus <> 1 ");
            formulaProducoes.AppendLine(" And produ1.CODEMPRESAS in (" + codEmpresas + ")");
            formulaProducoes.AppendLine("), 0) ");

            return formulaProducoes.ToString();
        }

        /// <summary>
        /// Nets the seed production stage movements for the product: 'E' stages add and every other
        /// type subtracts. Only stages flagged AtualizaDisponivel = 1, on productions with Situacao
        /// 'N', are counted.
        /// </summary>
        public string QueryProducoesSementesEtapasSQL(string codEmpresas, string aliasProduto = "prod.Cod", string aliasProdutoLote = "", string aliasGrupo = "")
        {
            StringBuilder formulaProducoes = new StringBuilder();

            formulaProducoes.Append(" ISNULL((");
            formulaProducoes.AppendLine(" Select sum(case when et.tipo ='E' Then et.Quantidade else et.Quantidade * -1 End) as Quantidade ");
            formulaProducoes.AppendLine("  From TAB_ProducoesSementesItensEtapas et ");
            formulaProducoes.AppendLine("  Inner Join TAB_ProducoesSementesItens psit on psit.cod = et.CodProducoesSementesItens ");
            formulaProducoes.AppendLine("  Inner Join TAB_ProducoesSementes ps on ps.Cod = psit.CodProducoesSementes ");
            if (string.IsNullOrWhiteSpace(aliasGrupo))
                formulaProducoes.AppendLine(" Where psit.CODPRODUTOS = " + aliasProduto);
            else
            {
                formulaProducoes.AppendLine(" INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = psit.CODPRODUTOS ");
                formulaProducoes.AppendLine(" INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS ");
                formulaProducoes.AppendLine(" WHERE GRUP1.NIVEL LIKE " + aliasGrupo + " + '%' ");
            }
            // Unlike the other alias parameters, this one is used as a literal lot value: single
            // quotes are doubled and the value is quoted. Null or empty means no lot filter.
            if (!string.IsNullOrEmpty(aliasProdutoLote))
                formulaProducoes.AppendLine(" And psit.Lote = '" + aliasProdutoLote.Replace("'", "''") + "'");
            formulaProducoes.AppendLine("  And ps.CodEmpresas in (" + codEmpresas + ")");
            formulaProducoes.AppendLine("  And et.CodProducoesSementesEtapas in (select Cod From TAB_ProducoesSementesEtapas Where AtualizaDisponivel = 1)");
            formulaProducoes.AppendLine("  And ps.Situacao = 'N' ");
            // HAVING over the whole set drops a net that is not positive, and ISNULL then turns
            // the missing row into 0, so this part is never negative. For example, E 100 with S 40
            // gives 60, while E 10 with S 30 gives 0.
            formulaProducoes.AppendLine("  Having sum(case when et.tipo ='E' Then et.Quantidade else et.Quantidade * -1 End) > 0 ");
            formulaProducoes.AppendLine("), 0) ");

            return formulaProducoes.ToString();
        }
    }
}
