/*
 * Builds SQL Server query text for a distributor export and returns it only as a string; the
 * caller runs it. Distributor returns one company with its city code. Invoice returns invoice item
 * lines for products in a supplier CTE within a date range. Stock returns per-day, per-lot
 * balances. Column aliases are fixed short names, and each CONVERT size sets a field's maximum
 * width. Company codes are embedded as quoted literals through ValorSql, and dates through
 * FormatHelper.Data, read back with style 103. The CTE text comes from ImplantaHelper and must
 * define every CTE name the FROM clauses use.
 */
using System;
using System.Linq;
using System.Text;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;
using Jalritor.Util;
using System.Data.SqlClient;
using Evvavex.Serialization;

namespace Jalritor.ERP.Dominio.Integracoes.Implanta { 
        public class Upl { 

        /// <summary>
        /// Returns one row for emp.Cod equal to codi_rev; because the city join is inner, a company
        /// with no matching TAB_Cidades row returns nothing.
        /// </summary>
        public static String Distributor(String codi_rev) {

            var sql = new System.Text.StringBuilder();

            sql.Append(" SELECT ");
            sql.AppendLine(" CONVERT(VARCHAR(20), emp.Cod) AS codi_rev, ");
            sql.AppendLine(" CONVERT(VARCHAR(60), emp.RazaoSocial) AS raza_rev, ");
            sql.AppendLine(" CONVERT(VARCHAR(14), emp.CNPJ) AS cnpj_rev, ");
            sql.AppendLine(" CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_rev ");
            sql.AppendLine(" FROM TAB_Empresas AS emp ");
            sql.AppendLine(" INNER JOIN TAB_Cidades AS cid ON emp.CodCidades = cid.Cod ");
            sql.AppendLine(" WHERE emp.Cod = " + ValorSql(codi_rev) + "; ");

            return sql.ToString();
        }

        public static String Invoice(String codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {

            var sql = new System.Text.StringBuilder();

            // The CTE text must define CTE_ProdutosFornecedores, which the FROM clause joins; only
            // products it lists appear.
            sql.AppendLine(" WITH " + ImplantaHelper.RetornaCTEProdutosFornecedores(TipoFornecedorAgrotoxico.UPL));

            sql.AppendLine(" Select ");
            // codi_ven is the note's Cod, so every item row of one note carries the same value.
            sql.AppendLine(" convert(varchar(max), convert(varchar, nt.Cod)) as codi_ven, ");
            sql.AppendLine(" convert(varchar(20), nt.CodEmpresas) as codi_rev, ");
            sql.AppendLine(" convert(varchar(max), prodF.CodClientes) as codi_fab, ");
            sql.AppendLine(" convert(varchar(2), nt.Modelo) as modl_ven, ");
            sql.AppendLine(" convert(varchar(20), nt.NumeroNota) as nume_ven, ");
            sql.AppendLine(" convert(varchar(20), nt.Serie) as seri_ven, ");
            // The delivery-address city is used when the note's address has CodCidades above 0;
            // otherwise the client's city is used. A note with no address row gets NULL from the
            // left join, ISNULL turns it into 0, and the client city applies.
            sql.AppendLine(" convert(VARCHAR(7), ");
            sql.AppendLine("        CASE");
	        sql.AppendLine("            WHEN ISNULL(cliEnd.CodCidades, 0) > 0 THEN cidEnd.CodCidadeIBGE");
	        sql.AppendLine("            ELSE cid.CodCidadeIBGE");
	        sql.AppendLine("    END) AS muni_ivn, ");

            sql.AppendLine(" convert(VARCHAR(1), nat.FinalidadeNFe) AS fina_ven,");
            // Style 23 renders the date as yyyy-mm-dd.
            sql.AppendLine(" convert(VARCHAR(10), nt.DataEmissao, 23) as data_ven, ");
            // Both columns take the item CFOP with dots removed, e.g. '5.102' becomes '5102';
            // cfop_ven is cut to 4 characters.
            sql.AppendLine(" convert(varchar(20), REPLACE(it.cfop, '.', '')) as oper_ven, ");
            sql.AppendLine(" convert(varchar(4), REPLACE(it.cfop, '.', '')) as cfop_ven, ");
            sql.AppendLine(" convert(varchar(60), cfCfop.DescricaoOperacao) as desc_opr, ");
            // Situacao 'N' exports as 'A'; any other value, NULL included, exports as 'C'.
            sql.AppendLine(" Case nt.Situacao When 'N' Then convert(varchar(1), 'A') Else convert(varchar(1), 'C') End stat_ven,");
            // Tipo 0 gives 'E'; any other value or NULL gives 'S'.
            sql.AppendLine("    CONVERT(VARCHAR(1), CASE nat.Tipo");
	        sql.AppendLine("        WHEN 0 THEN 'E'");
	        sql.AppendLine("        ELSE 'S'");
	        sql.AppendLine("    END) AS sina_opr,");
            sql.AppendLine(" convert(varchar(max), it.CodProdutos) as codi_pro, ");
            sql.AppendLine(" convert(varchar(60), prod.Descricao) as desc_pro, ");
            sql.AppendLine(" convert(varchar(8), prod.NCM) as ncmp_pro, ");
            sql.AppendLine(" convert(varchar(10), prod.UnidadeVenda) as unid_pro, ");
            // TOP 1 without ORDER BY takes one barcode, and which one is not fixed when a product
            // has several.
            sql.AppendLine(" convert(varchar(14), (Select Top 1 br.CodigoBarra From TAB_ProdutosCodigoBarra br Where br.CodProdutos = it.CodProdutos )) as barr_pro,");
            sql.AppendLine(" convert(varchar(15), NULL) as cind_pro, ");
            sql.AppendLine(" convert(VARCHAR(20), NULLIF(lote.Lote, '')) AS lote_ivn,");
            // The client CNPJ is sent only when ConsumidorFinal is 0 or missing; an empty CNPJ
            // becomes NULL.
            sql.AppendLine(" convert(varchar(14),  case when isnull(caf.ConsumidorFinal,0) = 0 then NULLIF(cli.CNPJ,'') else null end)  as dest_ven, ");
            // The lot quantity is used when it is non-zero, else QuantidadeLiquida, else 1. Lots
            // are left-joined, so an item split into lots of 4 and 6 yields two rows of 4 and 6,
            // and an item without lots yields one row.
            sql.AppendLine(" convert(NUMERIC(18, 3), CASE ISNULL(lote.Quantidade,0)");
            sql.AppendLine("            WHEN 0 THEN ISNULL(it.QuantidadeLiquida, 1)");
            sql.AppendLine("            ELSE lote.Quantidade");
            sql.AppendLine("        END ) AS qtde_ivn,");
            // Seller and culture codes of 0 become NULL.
            sql.AppendLine(" convert(varchar(20),  nullif(nt.CodVendedor, 0)) as codi_ved, ");
            sql.AppendLine(" convert(varchar(60), fun.Descricao) as nome_ved, ");
            sql.AppendLine(" convert(varchar(20),  nullif(it.CodCulturas, 0))  as codi_cul, ");
            sql.AppendLine(" convert(varchar(20), cul.Descricao) as desc_cul ");


            sql.AppendLine(" From TAB_Notas nt ");
            sql.AppendLine(" Inner Join TAB_NotasItens it on it.CodNotas = nt.Cod ");
            sql.AppendLine(" inner join CTE_ProdutosFornecedores prodF on it.CodProdutos = prodF.CodProdutos ");
            sql.AppendLine(" Inner Join TAB_Clientes cli on nt.CodClientes = cli.Cod ");
            sql.AppendLine(" Inner Join TAB_Produtos prod on it.CodProdutos = prod.Cod ");
            sql.AppendLine(" Inner Join TAB_Cidades cid on cid.cod = cli.CodCidades ");
            sql.AppendLine(" LEFT JOIN TAB_ClientesEnderecos AS cliEnd ON nt.CodClientesEnderecos = cliEnd.Cod ");
            sql.AppendLine(" LEFT JOIN TAB_Cidades AS cidEnd ON cliEnd.CodCidades = cidEnd.Cod ");
            sql.AppendLine(" INNER JOIN TAB_NaturezaOperacao AS nat ON nt.CodNaturezaOperacao = nat.Cod");
            sql.AppendLine(" Left Join TAB_ClientesInscricoes cliIns on nt.CodClientesInscricoes = cliIns.Cod ");
            sql.AppendLine(" Left Join TAB_Funcionarios fun on nt.CodVendedor = fun.Cod ");
            sql.AppendLine(" Left Join TAB_Culturas cul on cul.Cod=it.CodCulturas ");
            sql.AppendLine(" Left Join TAB_ConfiguracaoIntegracaoCFOPViews cfCfop on it.CFOP = cfCfop.CFOP ");
            sql.AppendLine(" LEFT JOIN TAB_NotasItensLote AS lote ON it.cod = lote.CodNotasItens");
            sql.AppendLine(" LEFT JOIN TAB_ClientesAtividadeFiscal caf on caf.Cod = cli.CodClientesAtividadeFiscal ");

            // The trailing -- comments end at the newline AppendLine adds; with Append they would
            // comment out the clauses that follow.
            sql.AppendLine(" Where prodF.CodClientes IN (Select CodClientes From TAB_ConfiguracaoIntegracaoFornecedoresViews where Tipo = 6) --Código do fornecedor ");
            sql.AppendLine(" and nt.CodNaturezaOperacao in (select cod from TAB_NaturezaOperacao where integrarupl = 1 )--Código da Natureza de Operação ");

            // Both date bounds are inclusive. Style 103 reads dd/mm/yyyy, so FormatHelper.Data
            // must produce that order.
            sql.AppendLine("    AND nt.CodEmpresas = " + ValorSql(codi_rev));
            sql.AppendLine("    AND nt.DataEmissao >= CONVERT(DATE, '" + Evvavex.Util.FormatHelper.Data(dataInicial) + "', 103)");
            sql.AppendLine("    AND nt.DataEmissao <= CONVERT(DATE, '" + Evvavex.Util.FormatHelper.Data(dataFinal) + "', 103)");


            return sql.ToString();
        }


        public static String Stock(string codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            var sql = new System.Text.StringBuilder();

            // Append here puts the CTE text directly before ' select'. This CTE text is built with
            // codi_rev and must define CTE_Datas, CTE_ProdutosFornecedores and CTE_Disponivel.
            sql.Append(" With " + ImplantaHelper.RetornaCTEStock(codi_rev, TipoFornecedorAgrotoxico.UPL));
          
            sql.AppendLine(" select ");
            sql.AppendLine(" tab.codi_rev, ");
            sql.AppendLine(" tab.codi_fab, ");
            sql.AppendLine(" tab.codi_pro, ");
            sql.AppendLine(" tab.desc_pro, ");
            sql.AppendLine(" tab.ncmp_pro, ");
            sql.AppendLine(" tab.unid_pro, ");
            sql.AppendLine(" tab.cind_pro, ");
            sql.AppendLine(" tab.date_pro, ");
            sql.AppendLine(" tab.lote_pro, ");
            sql.AppendLine(" tab.dven_pro, ");
            sql.AppendLine(" tab.barr_pro, ");
            // Rows that differ only in stock type or quantities are summed. For example, two stock
            // types holding 10 and 5 of one lot on one day export 15. The available quantity, the
            // same on each of those rows, is taken once.
            sql.AppendLine(" isnull(sum(qtde_pro),0) as qtde_pro,   ");
            sql.AppendLine(" max(qtdi_pro) as qtdi_pro, ");
            sql.AppendLine(" sum(qtdt_pro) as qtdt_pro ");

            sql.AppendLine(" from ( ");

            // The inner query yields rows per day, stock type and lot; DISTINCT collapses
            // duplicates from the joins before the outer query groups them.
            sql.AppendLine(" Select distinct ");
            sql.AppendLine(" convert(varchar(20), kar.TipoEstoque) as tipo_est, ");
            sql.AppendLine(" convert(varchar(20), kar.CodEmpresas) as codi_rev, ");
            sql.AppendLine(" convert(varchar(max), prodF.CodClientes) as codi_fab, ");
            sql.AppendLine(" convert(varchar(max), prod.Cod) as codi_pro, ");
            sql.AppendLine(" convert(varchar(60), prod.Descricao) as desc_pro, ");
            sql.AppendLine(" convert(varchar(8), prod.NCM) as ncmp_pro, ");
            sql.AppendLine(" convert(varchar(10), prod.UnidadeVenda) as unid_pro, ");
            sql.AppendLine(" convert(varchar(14), (Select Top 1 br.CodigoBarra ");
            sql.AppendLine("    From TAB_ProdutosCodigoBarra br ");
            sql.AppendLine("    Where br.CodProdutos = prod.Cod ");
            sql.AppendLine("    )) as barr_pro, ");
            sql.AppendLine(" convert(varchar(15), NULL) as cind_pro, ");
            sql.AppendLine(" convert(VARCHAR(10), d.dataAtual, 23) as date_pro, ");
            sql.AppendLine(" convert(varchar(20), nullif(kar.Lote, '')) as lote_pro,");
            sql.AppendLine(" convert(VARCHAR(10), lote.Validade, 23) as dven_pro, ");
            // Balance on that day is the newest Kardex row up to d.dataAtual for the same product,
            // company and stock type, highest Cod first, and 0 when none exists. Lot and client
            // narrow the match only when the stock type controls them (ControlarGradeLote 1,
            // ControlaCliente 'S'); otherwise each CASE compares the column with itself.
            sql.AppendLine(" convert(numeric(18,3), Isnull((Select top 1 k1.EstoqueAtual ");
            sql.AppendLine(" From TAB_Kardex k1 ");
            sql.AppendLine(" Where k1.CodProdutos = kar.CodProdutos ");
            sql.AppendLine(" and k1.Lote = (CASE vgl.ControlarGradeLote WHEN 1 THEN kar.Lote ELSE k1.Lote END) ");
            sql.AppendLine(" and k1.CodClientes = (CASE vCli.ControlaCliente WHEN 'S' THEN kar.CodClientes ELSE k1.CodClientes END) ");
            sql.AppendLine(" and k1.CodEmpresas = kar.CodEmpresas ");
            sql.AppendLine(" and k1.TipoEstoque = kar.TipoEstoque ");
            sql.AppendLine(" and k1.Data <= d.dataAtual ");
            sql.AppendLine(" order by k1.Cod desc, k1.Data desc ");
            sql.AppendLine(" ), 0)) as qtde_pro, ");
            // qtdi_pro comes from CTE_Disponivel per product and company; qtdt_pro is always 0.
            sql.AppendLine(" convert(numeric(18,3), disp.disponivel) as qtdi_pro, ");
            sql.AppendLine(" convert(numeric(18,3), 0) as qtdt_pro ");

            // The comma join pairs every date in CTE_Datas with every product row, so a 3-day
            // range with 2 lots gives 6 inner rows per stock type before grouping.
            sql.AppendLine(" from CTE_Datas d,TAB_produtos prod ");
            sql.AppendLine(" inner join CTE_ProdutosFornecedores prodF on prod.Cod = prodF.CodProdutos ");
            sql.AppendLine(" Inner Join TAB_ProdutosEstoque kar on kar.CodProdutos = prod.Cod ");
            sql.AppendLine(" LEFT JOIN VIEW_TipoEstoqueControlarCliente AS vCli ON kar.TipoEstoque = vCli.TipoEstoque ");
            sql.AppendLine(" LEFT JOIN VIEW_TipoEstoqueControlarGradeLote AS vgl ON kar.TipoEstoque = vgl.TipoEstoque ");
            // The lot detail is left-joined, but the inner CTE_Disponivel join then requires
            // kar.Lote = lote.Lote, so stock without a lot detail drops out. A lot detail with
            // CodEmpresas 0 or NULL matches any company.
            sql.AppendLine(" LEFT JOIN TAB_ProdutosLotesDetalhes AS lote ON prod.Cod = lote.CodProdutos");
            sql.AppendLine(" INNER JOIN CTE_Disponivel AS disp ON disp.CodProdutos = prodF.CodProdutos AND disp.CodEmpresas = prodF.CodEmpresas");
            sql.AppendLine("        AND kar.Lote = lote.Lote");
            sql.AppendLine("        AND kar.CodEmpresas = CASE ISNULL(lote.CodEmpresas,0)");
            sql.AppendLine("                                  WHEN 0 THEN kar.CodEmpresas");
            sql.AppendLine("                                  ELSE lote.CodEmpresas END");
            sql.AppendLine(" Where prodF.CodClientes IN (Select CodClientes From TAB_ConfiguracaoIntegracaoFornecedoresViews where Tipo = 6) ");

            sql.AppendLine(" and kar.TipoEstoque in (SELECT Cod ");
            sql.AppendLine(" FROM VIEW_TiposEstoque AS v  ");
            sql.AppendLine(" WHERE v.Cod = 1 ");
            sql.AppendLine(" OR v.TipoEstoqueTipo = 1) ");

            sql.AppendLine("    AND d.DataAtual >= CONVERT(DATE, '" + Evvavex.Util.FormatHelper.Data(dataInicial) + "', 103)");
            sql.AppendLine("    AND d.DataAtual <= CONVERT(DATE, '" + Evvavex.Util.FormatHelper.Data(dataFinal) + "', 103)");

            sql.AppendLine("    AND kar.CodEmpresas = " + ValorSql(codi_rev));
            // Keeps only lots that have at least one Kardex movement for the product in this
            // company.
            sql.AppendLine("    AND EXISTS (select 1 from TAB_Kardex k where k.codprodutos = kar.CodProdutos and k.CodEmpresas = kar.CodEmpresas and k.lote = kar.lote) ");


            sql.AppendLine(" ) tab ");
            sql.AppendLine(" group by ");
            sql.AppendLine(" tab.codi_rev, ");
            sql.AppendLine(" tab.codi_fab, ");
            sql.AppendLine(" tab.codi_pro, ");
            sql.AppendLine(" tab.desc_pro, ");
            sql.AppendLine(" tab.ncmp_pro, ");
            sql.AppendLine(" tab.unid_pro, ");
            sql.AppendLine(" tab.cind_pro, ");
            sql.AppendLine(" tab.date_pro, ");
            sql.AppendLine(" tab.lote_pro, ");
            sql.AppendLine(" tab.dven_pro, ");
            sql.AppendLine(" tab.barr_pro ");
            // Lifts SQL Server's default limit of 100 recursion levels for any recursive CTE in
            // the statement.
            sql.AppendLine("OPTION (MAXRECURSION 0);");


            return sql.ToString();
        }

        /// <summary>
        /// Wraps the value in single quotes and doubles any quote inside, e.g. ab'c becomes
        /// 'ab''c'; null becomes ''.
        /// </summary>
        private static String ValorSql(String valor)
        {
            return "'" + (valor ?? "").Replace("'", "''") + "'";
        }

    }
}
