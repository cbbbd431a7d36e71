// The SQL pieces of the stock class that the available stock (EstoqueDisponivel.QuerySQL), the stock
// reports and the inventory embed in their queries: each returns an expression over
// TAB_ProdutosEstoque (or TAB_ProdutosValorComercial) correlated to the caller's product alias, in
// the form of the SQL pieces of EstoqueDisponivel.ConsultasSQL.cs.
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Text;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;

    public partial class Estoque
    {
        /// <summary>
        /// Current stock of the product (or of every product of the group level aliasGrupo) in the
        /// companies and stock types given as comma-separated lists (or SQL expressions).
        /// removeParentesesCodEmpresas takes the companies out of the parentheses they may come in.
        /// aliasProdutoLote (an SQL expression) narrows it to one lot, linhaGrade/colunaGrade to the
        /// lots of one grid line/column, codClientes to those clients' stock.
        /// somenteEstoquePositivo leaves rows at or below zero out; desconsiderarEstoqueClientes
        /// leaves out the stock kept for clients.
        /// </summary>
        public string EstoqueAtualSQL(string codEmpresas, string tipoEstoque, string aliasProduto = "prod.Cod", string aliasProdutoLote = "", string aliasGrupo = "",
            bool removeParentesesCodEmpresas = true, string codClientes = "", string linhaGrade = "", string colunaGrade = "",
            bool somenteEstoquePositivo = false, bool desconsiderarEstoqueClientes = false)
        {
            var query = new StringBuilder();
            query.Append(" ISNULL((SELECT SUM(ISNULL(EST1.ESTOQUEATUAL, 0)) ");
            query.AppendLine(" FROM TAB_PRODUTOSESTOQUE EST1 ");
            query.AppendLine(FiltroEstoque(codEmpresas, tipoEstoque, aliasProduto, aliasProdutoLote, aliasGrupo, removeParentesesCodEmpresas, codClientes, linhaGrade, colunaGrade));
            if (somenteEstoquePositivo)
                query.AppendLine(" AND EST1.ESTOQUEATUAL > 0 ");
            if (desconsiderarEstoqueClientes)
                query.AppendLine(" AND ISNULL(EST1.CODCLIENTES, 0) = 0 ");
            query.AppendLine("), 0) ");
            return query.ToString();
        }

        /// <summary>
        /// Cost (TAB_ProdutosEstoque.Custo) of the product in the companies and stock types given;
        /// where rows differ (companies, lots), the highest.
        /// </summary>
        public string SQLCusto(string codEmpresas, string aliasProduto, string tipoEstoque, string aliasProdutoLote = "", string aliasGrupo = "", int codClientes = 0, string linhaGrade = "", string colunaGrade = "")
        {
            return CustoSQL("CUSTO", codEmpresas, aliasProduto, tipoEstoque, aliasProdutoLote, aliasGrupo, codClientes, linhaGrade, colunaGrade);
        }

        /// <summary>
        /// Average cost (TAB_ProdutosEstoque.CustoMedio), like SQLCusto.
        /// </summary>
        public string SQLCustoMedio(string codEmpresas, string aliasProduto, string tipoEstoque, string aliasProdutoLote = "", string aliasGrupo = "", int codClientes = 0, string linhaGrade = "", string colunaGrade = "")
        {
            return CustoSQL("CUSTOMEDIO", codEmpresas, aliasProduto, tipoEstoque, aliasProdutoLote, aliasGrupo, codClientes, linhaGrade, colunaGrade);
        }

        /// <summary>
        /// Commercial value of the product (TAB_ProdutosValorComercial) in the companies given; the
        /// highest where companies differ.
        /// </summary>
        public string SQLValorComercial(string codEmpresas, string aliasProduto)
        {
            var query = new StringBuilder();
            query.Append(" ISNULL((SELECT MAX(VC1.VALORCOMERCIAL) FROM TAB_PRODUTOSVALORCOMERCIAL VC1 ");
            query.AppendLine(" WHERE VC1.CODPRODUTOS = " + aliasProduto);
            query.AppendLine(" AND VC1.CODEMPRESAS IN (" + SemParenteses(codEmpresas) + ")), 0) ");
            return query.ToString();
        }

        /// <summary>
        /// The select list and source of the product's stock location (TAB_ProdutosEstoque.LocalEstoque)
        /// in the filter's companies and stock type, for a caller's "(SELECT ...)".
        /// </summary>
        public string LocalEstoqueSQL(MV_FiltrosConsultas filtros)
        {
            var query = new StringBuilder();
            query.Append(" TOP 1 EST1.LOCALESTOQUE FROM TAB_PRODUTOSESTOQUE EST1 ");
            query.AppendLine(FiltroEstoque(filtros.CodEmpresas, filtros.TipoEstoque.ToString(), filtros.AliasProduto, "", filtros.AliasGrupo, filtros.RemoveParentesesCodEmpresasEstoqueAtual, "", "", ""));
            query.AppendLine(" AND ISNULL(EST1.LOCALESTOQUE, '') <> '' ");
            return query.ToString();
        }

        /// <summary>
        /// The available stock's SQL (EstoqueDisponivel.QuerySQL) for the filter: its formula, mobile
        /// form, companies and the service orders, pre-sales and order items (comma-separated codes)
        /// it leaves out.
        /// </summary>
        public string EstoqueDisponivelSQL(MV_FiltrosConsultas filtros)
        {
            var estoqueDisponivel = new EstoqueDisponivel(db)
                .asFormula(filtros.Formula)
                .asMobile(filtros.Mobile)
                .asCodOrdensServicosNewDesconsiderar(Codigos(filtros.CodOrdensServicosNewEX))
                .asCodPreVendasDesconsiderar(Codigos(filtros.CodPreVendaEX))
                .asCodPedidosItensVendaDesconsiderar(Codigos(filtros.CodPedidosItensEX));
            return estoqueDisponivel.QuerySQL(filtros.CodEmpresas, filtros.AliasProduto, "", filtros.AliasGrupo ?? "",
                filtros.RemoveParentesesCodEmpresasEstoqueAtual, filtros.DesconsiderarEmpresasConfiguradorGeral);
        }

        private string CustoSQL(string coluna, string codEmpresas, string aliasProduto, string tipoEstoque, string aliasProdutoLote, string aliasGrupo, int codClientes, string linhaGrade, string colunaGrade)
        {
            var query = new StringBuilder();
            query.Append(" ISNULL((SELECT MAX(ISNULL(EST1." + coluna + ", 0)) ");
            query.AppendLine(" FROM TAB_PRODUTOSESTOQUE EST1 ");
            query.AppendLine(FiltroEstoque(codEmpresas, tipoEstoque, aliasProduto, aliasProdutoLote, aliasGrupo, true, codClientes > 0 ? codClientes.ToString() : "", linhaGrade, colunaGrade));
            query.AppendLine("), 0) ");
            return query.ToString();
        }

        /// <summary>
        /// The joins and WHERE over TAB_ProdutosEstoque EST1 shared by the pieces above.
        /// </summary>
        private static string FiltroEstoque(string codEmpresas, string tipoEstoque, string aliasProduto, string aliasProdutoLote, string aliasGrupo, bool removeParentesesCodEmpresas,
            string codClientes, string linhaGrade, string colunaGrade)
        {
            var query = new StringBuilder();
            if (string.IsNullOrWhiteSpace(aliasGrupo))
                query.AppendLine(" WHERE EST1.CODPRODUTOS = " + aliasProduto);
            else
            {
                query.AppendLine(" INNER JOIN TAB_PRODUTOS AS PROD1 ON PROD1.COD = EST1.CODPRODUTOS ");
                query.AppendLine(" INNER JOIN TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS ");
                query.AppendLine(" WHERE GRUP1.NIVEL LIKE " + aliasGrupo + " + '%' ");
            }
            query.AppendLine(" AND EST1.CODEMPRESAS IN (" + (removeParentesesCodEmpresas ? SemParenteses(codEmpresas) : codEmpresas) + ") ");
            query.AppendLine(" AND EST1.TIPOESTOQUE IN (" + tipoEstoque + ") ");
            if (!string.IsNullOrWhiteSpace(aliasProdutoLote))
                query.AppendLine(" AND EST1.LOTE = " + aliasProdutoLote);
            if (!string.IsNullOrWhiteSpace(codClientes))
                query.AppendLine(" AND EST1.CODCLIENTES IN (" + codClientes + ") ");
            if (!string.IsNullOrEmpty(colunaGrade) || !string.IsNullOrEmpty(linhaGrade))
            {
                query.AppendLine(" AND EST1.LOTE IN (SELECT T.COD FROM TAB_PRODUTOSGRADE G INNER JOIN TAB_PRODUTOSGRADETIPO T ON T.CODPRODUTOSGRADE = G.COD WHERE 1 = 1 ");
                if (!string.IsNullOrEmpty(colunaGrade))
                    query.AppendLine(" AND T.COLUNA = '" + colunaGrade.Replace("'", "''") + "'");
                if (!string.IsNullOrEmpty(linhaGrade))
                    query.AppendLine(" AND T.LINHA = '" + linhaGrade.Replace("'", "''") + "'");
                query.AppendLine(" )");
            }
            return query.ToString();
        }

        private static string SemParenteses(string codEmpresas)
        {
            return (codEmpresas ?? string.Empty).Trim().TrimStart('(').TrimEnd(')');
        }

        private static List<int> Codigos(string codigos)
        {
            if (string.IsNullOrWhiteSpace(codigos))
                return null;
            return codigos.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(c => int.Parse(c.Trim())).ToList();
        }
    }
}
