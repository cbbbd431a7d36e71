/*
 * Assembles SQL text for dashboard indicators over invoices, orders and cash movements; it runs
 * nothing itself. The pieces fit in this order: CTEs first (MontaCTEPedidos opens with WITH,
 * MontaCTEValoresProdutos writes neither WITH nor comma, the other two take a flag for the
 * separating comma), MontaAgrupamento inside the SELECT list, MontaLeftOuterJoin after the FROM,
 * MontaCondicao after a WHERE, MontaGroupBy at the end, and
 * AgrupaQueryPorNivelPosicaoProdutosGrupos wrapped around the finished query. Grouping columns,
 * their joins and the GROUP BY are all derived from the one private table Colunas, which keeps the
 * selected columns, the joined aliases and the grouped columns in step.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades.Vinculos;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    /// <summary>
    /// Builds the pieces of an indicator's query from its settings: the grouping columns
    /// (CodAgrupamento, Agrupamento and, for date groupings, DataEmissao), the joins they and the
    /// filters need, the indicator's conditions, the GROUP BY, and the CTEs for composed invoice
    /// values, cost centres, order items and the product-group level.
    /// Aliases: nt invoices ([est].TAB_Notas or CTE_ValoresProdutos), it invoice items, ped order items
    /// (CTE_Pedidos), bc cash movements (CTE_BancosCaixa), cli, cid, fun, prod. Joining items gives
    /// one row per item: an invoice total grouped or filtered by a product field counts once per item
    /// that matches.
    /// Condition values are the codes the indicator stores; they are written as integers (or as
    /// quoted text for the state and similarity codes), never as free text.
    /// </summary>
    public class FonteDadosIndicadores
    {
        private DataBaseEntities _db;

        public FonteDadosIndicadores(DataBaseEntities db)
        {
            _db = db;
        }

        #region Agrupamento

        /// <summary>
        /// The period label of a date column, as MontaIndicador orders it.
        /// </summary>
        private static string RotuloData(string campo, int agrupamento)
        {
            // Four-character year; every period label ends with it, so labels read period/year and
            // sort within a year.
            var ano = "CAST(YEAR(" + campo + ") AS VARCHAR(4))";
            // For a date in month 3: DataSemestre gives '01/' plus the year (months 1 to 6 are
            // '01/'), DataTrimestre gives '01/' plus the year, DataMes gives '03/' plus the year
            // after RIGHT pads the month to two digits, and DataSemana pads the week number the
            // same way.
            switch ((TipoPeriodoData)agrupamento)
            {
                case TipoPeriodoData.DataAno:
                    return ano;
                case TipoPeriodoData.DataSemestre:
                    return "CASE WHEN MONTH(" + campo + ") < 7 THEN '01/' ELSE '02/' END + " + ano;
                case TipoPeriodoData.DataTrimestre:
                    return "'0' + CAST(DATEPART(QUARTER, " + campo + ") AS VARCHAR(1)) + '/' + " + ano;
                case TipoPeriodoData.DataMes:
                    return "RIGHT('0' + CAST(MONTH(" + campo + ") AS VARCHAR(2)), 2) + '/' + " + ano;
                case TipoPeriodoData.DataSemana:
                    return "RIGHT('0' + CAST(DATEPART(WEEK, " + campo + ") AS VARCHAR(2)), 2) + '/' + " + ano;
                default:
                    // Any other date grouping lands here; SQL Server style 103 writes
                    // day/month/year, so each label is a single day.
                    return "CONVERT(VARCHAR(10), " + campo + ", 103)";
            }
        }

        private static bool EhData(int agrupamento)
        {
            // Inclusive test on the numeric value, so it relies on the TipoPeriodoData members
            // from DataAno to DataDia being consecutive; a grouping of any source whose number
            // lies in that range is treated as a date.
            return agrupamento >= (int)TipoPeriodoData.DataAno && agrupamento <= (int)TipoPeriodoData.DataDia;
        }

        /// <summary>
        /// Code and description of a grouping, by source ("nt", "ped" or "bc"); null when the
        /// grouping has no column.
        /// </summary>
        private static string[] Colunas(string fonte, int agrupamento, string campoData)
        {
            // Dates are checked before the source, so all three sources share the same date
            // handling, each with its own date column.
            if (EhData(agrupamento))
            {
                var rotulo = RotuloData(campoData, agrupamento);
                // The label fills both code and description, and the third entry is the day
                // itself: Selecao turns it into DataEmissao, and Agrupar's Distinct folds the
                // repeated label, so the GROUP BY is label plus day.
                return new[] { rotulo, rotulo, "CONVERT(DATE, " + campoData + ")" };
            }

            // Cash rows carry their descriptions as bc columns, so these groupings need no
            // description join.
            if (fonte == "bc")
            {
                switch ((AgrupamentoIndicadorFinanceiro)agrupamento)
                {
                    case AgrupamentoIndicadorFinanceiro.Empresa: return new[] { "bc.CodEmpresas", "bc.Empresas" };
                    case AgrupamentoIndicadorFinanceiro.CentrosDeCusto: return new[] { "bc.CodCentrosCusto", "bc.CentrosCusto" };
                }
                // A financial grouping with no column here yields null, which makes Selecao write
                // empty codes and Agrupar write no GROUP BY.
                return null;
            }

            if (fonte == "nt")
            {
                switch ((AgrupamentoIndicadorNotas)agrupamento)
                {
                    case AgrupamentoIndicadorNotas.Empresa: return new[] { "nt.CodEmpresas", "emp.Descricao" };
                    case AgrupamentoIndicadorNotas.NaturezaOperacao: return new[] { "nt.CodNaturezaOperacao", "nat.Descricao" };
                    case AgrupamentoIndicadorNotas.Cliente: return new[] { "nt.CodClientes", "cli.Descricao" };
                    case AgrupamentoIndicadorNotas.Cidade: return new[] { "cli.CodCidades", "cid.Descricao" };
                    // State is both code and description; Agrupar's Distinct leaves it once in the
                    // GROUP BY.
                    case AgrupamentoIndicadorNotas.Estado: return new[] { "cid.Estado", "cid.Estado" };
                    case AgrupamentoIndicadorNotas.Vendedor: return new[] { "nt.CodVendedor", "fun.Descricao" };
                    case AgrupamentoIndicadorNotas.Produto: return new[] { "it.CodProdutos", "prod.Descricao" };
                    case AgrupamentoIndicadorNotas.GrupoProduto: return new[] { "prod.CodProdutosGrupos", "grp.Descricao" };
                    case AgrupamentoIndicadorNotas.Categoria: return new[] { "prod.CodCategorias", "cat.Descricao" };
                    // Read from CTE_CentroCusto (ntCC), which MontaLeftOuterJoin inner-joins for
                    // this grouping.
                    case AgrupamentoIndicadorNotas.CentrosDeCusto: return new[] { "ntCC.CodCentrosCusto", "ntCC.CentroCusto" };
                    case AgrupamentoIndicadorNotas.MarcaProduto: return new[] { "prod.CodProdutosMarcas", "marca.Descricao" };
                    case AgrupamentoIndicadorNotas.GrupoSimilaridade: return new[] { "prod.GrupoSimilaridade", "prod.GrupoSimilaridade" };
                }
                return null;
            }

            // Any source string other than bc or nt, including ped, falls through to the order
            // groupings.
            switch ((AgrupamentoIndicadorPedidos)agrupamento)
            {
                case AgrupamentoIndicadorPedidos.Empresa: return new[] { "ped.CodEmpresas", "emp.Descricao" };
                case AgrupamentoIndicadorPedidos.NaturezaOperacao: return new[] { "ped.CodNaturezaOperacao", "nat.Descricao" };
                case AgrupamentoIndicadorPedidos.Cliente: return new[] { "ped.CodClientes", "cli.Descricao" };
                case AgrupamentoIndicadorPedidos.Cidade: return new[] { "cli.CodCidades", "cid.Descricao" };
                case AgrupamentoIndicadorPedidos.Estado: return new[] { "cid.Estado", "cid.Estado" };
                case AgrupamentoIndicadorPedidos.Vendedor: return new[] { "ped.CodVendedores", "fun.Descricao" };
                // Only orders have an auxiliary seller, joined under its own alias funAux so it
                // does not clash with fun.
                case AgrupamentoIndicadorPedidos.VendedorAuxiliar: return new[] { "ped.CodVendedoresAuxiliar", "funAux.Descricao" };
                case AgrupamentoIndicadorPedidos.Produto: return new[] { "ped.CodProdutos", "prod.Descricao" };
                case AgrupamentoIndicadorPedidos.GrupoProduto: return new[] { "prod.CodProdutosGrupos", "grp.Descricao" };
                case AgrupamentoIndicadorPedidos.Categoria: return new[] { "prod.CodCategorias", "cat.Descricao" };
                case AgrupamentoIndicadorPedidos.MarcaProduto: return new[] { "prod.CodProdutosMarcas", "marca.Descricao" };
                case AgrupamentoIndicadorPedidos.StatusPedido: return new[] { "ped.Status", "pedSt.Descricao" };
                case AgrupamentoIndicadorPedidos.GrupoSimilaridade: return new[] { "prod.GrupoSimilaridade", "prod.GrupoSimilaridade" };
            }
            return null;
        }

        private static string Selecao(string[] colunas)
        {
            // No grouping column: empty code and description keep the select list the same shape,
            // so whatever reads CodAgrupamento and Agrupamento still finds them.
            if (colunas == null)
                return " '' AS CodAgrupamento, '' AS Agrupamento, ";

            // The trailing comma means the caller continues the select list after this text.
            // Example: AgrupamentoIndicadorNotas.Cliente gives ' nt.CodClientes AS CodAgrupamento,
            // cli.Descricao AS Agrupamento, '.
            return " " + colunas[0] + " AS CodAgrupamento, " + colunas[1] + " AS Agrupamento, "
                + (colunas.Length > 2 ? colunas[2] + " AS DataEmissao, " : string.Empty);
        }

        private static string Agrupar(string[] colunas)
        {
            // Distinct drops repeated columns, e.g. state's cid.Estado, cid.Estado becomes GROUP
            // BY cid.Estado; with null nothing is written and the query has no GROUP BY.
            return colunas == null ? string.Empty : " GROUP BY " + string.Join(", ", colunas.Distinct());
        }

        /// <summary>
        /// Each overload fixes the alias prefix and the date column of its source: DataEmissao for
        /// invoices, Data for orders and cash movements.
        /// </summary>
        public string MontaAgrupamento(AgrupamentoIndicadorNotas agrupamento) => Selecao(Colunas("nt", (int)agrupamento, "nt.DataEmissao"));

        public string MontaAgrupamento(AgrupamentoIndicadorPedidos agrupamento) => Selecao(Colunas("ped", (int)agrupamento, "ped.Data"));

        public string MontaAgrupamento(AgrupamentoIndicadorFinanceiro agrupamento) => Selecao(Colunas("bc", (int)agrupamento, "bc.Data"));

        /// <summary>
        /// For invoices grouped by cost centre the row is one cost-centre share, so its own columns
        /// are grouped too.
        /// </summary>
        public string MontaGroupBy(AgrupamentoIndicadorNotas agrupamento)
        {
            // ntCC.Cod and CodItem are the share's own key, so two shares of one invoice under the
            // same centre stay two rows instead of merging; no date column is grouped on this
            // path.
            if (agrupamento == AgrupamentoIndicadorNotas.CentrosDeCusto)
                return " GROUP BY ntCC.Cod, ntCC.CodItem, ntCC.Valor, ntCC.ValorDevolucao, ntCC.CodCentrosCusto, ntCC.CentroCusto ";

            return Agrupar(Colunas("nt", (int)agrupamento, "nt.DataEmissao"));
        }

        public string MontaGroupBy(AgrupamentoIndicadorPedidos agrupamento) => Agrupar(Colunas("ped", (int)agrupamento, "ped.Data"));

        public string MontaGroupBy(AgrupamentoIndicadorFinanceiro agrupamento) => Agrupar(Colunas("bc", (int)agrupamento, "bc.Data"));

        #endregion

        #region Vínculos

        /// <summary>
        /// The joins the grouping and the filters of an invoice indicator read. Over the composed
        /// values (semComposicao false) the rows are already the CTE's.
        /// </summary>
        public string MontaLeftOuterJoin(AgrupamentoIndicadorNotas agrupamento, MV_VinculosNotas vinculos, bool semComposicao = true)
        {
            var sql = new StringBuilder();
            // Any product-based filter or grouping needs TAB_Produtos (prod), which is reached
            // through the items (it).
            var produto = vinculos.VincularProdutos || vinculos.VincularProdutosMarca || vinculos.VincularGrupoSimilaridade || vinculos.VincularProdutosFornecedores
                || agrupamento == AgrupamentoIndicadorNotas.Produto || agrupamento == AgrupamentoIndicadorNotas.GrupoProduto || agrupamento == AgrupamentoIndicadorNotas.Categoria
                || agrupamento == AgrupamentoIndicadorNotas.MarcaProduto || agrupamento == AgrupamentoIndicadorNotas.GrupoSimilaridade;
            // Clients always come with their city, because city and state groupings and filters
            // read cid.
            var cliente = vinculos.VincularClientes || vinculos.VincularEstados || agrupamento == AgrupamentoIndicadorNotas.Cliente
                || agrupamento == AgrupamentoIndicadorNotas.Cidade || agrupamento == AgrupamentoIndicadorNotas.Estado;

            // Grouping by cost centre inner-joins, so invoices without cost-centre shares drop out
            // and each invoice repeats once per share; a cost-centre filter alone uses a left
            // join.
            if (agrupamento == AgrupamentoIndicadorNotas.CentrosDeCusto)
                sql.AppendLine(" INNER JOIN CTE_CentroCusto ntCC ON ntCC.CodNotas = nt.Cod ");
            else if (vinculos.VincularCentroDeCusto)
                sql.AppendLine(" LEFT OUTER JOIN CTE_CentroCusto ntCC ON ntCC.CodNotas = nt.Cod ");

            // Company and nature-of-operation descriptions are joined only for their own grouping;
            // filters on them read nt's code columns.
            if (agrupamento == AgrupamentoIndicadorNotas.Empresa)
                sql.AppendLine(" LEFT OUTER JOIN TAB_Empresas emp ON emp.Cod = nt.CodEmpresas ");
            if (agrupamento == AgrupamentoIndicadorNotas.NaturezaOperacao)
                sql.AppendLine(" LEFT OUTER JOIN TAB_NaturezaOperacao nat ON nat.Cod = nt.CodNaturezaOperacao ");
            if (cliente)
            {
                sql.AppendLine(" LEFT OUTER JOIN TAB_Clientes cli ON cli.Cod = nt.CodClientes ");
                sql.AppendLine(" LEFT OUTER JOIN TAB_Cidades cid ON cid.Cod = cli.CodCidades ");
            }
            if (vinculos.VincularVendedor || agrupamento == AgrupamentoIndicadorNotas.Vendedor)
                sql.AppendLine(" LEFT OUTER JOIN TAB_Funcionarios fun ON fun.Cod = nt.CodVendedor ");
            // Items are joined for product needs and also for item-level or stock filters that do
            // not need TAB_Produtos.
            if (produto || vinculos.VincularNotasItens || vinculos.VincularProdutosEstoque)
                sql.AppendLine(" LEFT OUTER JOIN TAB_NotasItens it ON it.CodNotas = nt.Cod ");
            // Group, category and brand description tables come only with their grouping, since
            // filters read prod's code columns directly.
            if (produto)
                sql.AppendLine(JoinProdutos("it.CodProdutos", (int)agrupamento == (int)AgrupamentoIndicadorNotas.GrupoProduto, agrupamento == AgrupamentoIndicadorNotas.Categoria, agrupamento == AgrupamentoIndicadorNotas.MarcaProduto));

            return sql.ToString();
        }

        public string MontaLeftOuterJoin(AgrupamentoIndicadorPedidos agrupamento, MV_VinculosPedidos vinculos)
        {
            var sql = new StringBuilder();
            // Same rule as invoices, with product group and category filters also pulling in prod.
            var produto = vinculos.VincularProdutos || vinculos.VincularProdutosMarca || vinculos.VincularProdutosGrupo || vinculos.VincularProdutosCategoria
                || vinculos.VincularGrupoSimilaridade || vinculos.VincularProdutosFornecedores
                || agrupamento == AgrupamentoIndicadorPedidos.Produto || agrupamento == AgrupamentoIndicadorPedidos.GrupoProduto || agrupamento == AgrupamentoIndicadorPedidos.Categoria
                || agrupamento == AgrupamentoIndicadorPedidos.MarcaProduto || agrupamento == AgrupamentoIndicadorPedidos.GrupoSimilaridade;
            var cliente = vinculos.VincularClientes || vinculos.VincularEstado || agrupamento == AgrupamentoIndicadorPedidos.Cliente
                || agrupamento == AgrupamentoIndicadorPedidos.Cidade || agrupamento == AgrupamentoIndicadorPedidos.Estado;

            if (agrupamento == AgrupamentoIndicadorPedidos.Empresa)
                sql.AppendLine(" LEFT OUTER JOIN TAB_Empresas emp ON emp.Cod = ped.CodEmpresas ");
            // Nature of operation is also joined when the VincularTipoNatureza flag is set, not
            // only for its grouping.
            if (agrupamento == AgrupamentoIndicadorPedidos.NaturezaOperacao || vinculos.VincularTipoNatureza)
                sql.AppendLine(" LEFT OUTER JOIN TAB_NaturezaOperacao nat ON nat.Cod = ped.CodNaturezaOperacao ");
            if (cliente)
            {
                sql.AppendLine(" LEFT OUTER JOIN TAB_Clientes cli ON cli.Cod = ped.CodClientes ");
                sql.AppendLine(" LEFT OUTER JOIN TAB_Cidades cid ON cid.Cod = cli.CodCidades ");
            }
            if (vinculos.VincularVendedor || agrupamento == AgrupamentoIndicadorPedidos.Vendedor)
                sql.AppendLine(" LEFT OUTER JOIN TAB_Funcionarios fun ON fun.Cod = ped.CodVendedores ");
            if (agrupamento == AgrupamentoIndicadorPedidos.VendedorAuxiliar)
                sql.AppendLine(" LEFT OUTER JOIN TAB_Funcionarios funAux ON funAux.Cod = ped.CodVendedoresAuxiliar ");
            if (agrupamento == AgrupamentoIndicadorPedidos.StatusPedido)
                sql.AppendLine(" LEFT OUTER JOIN TAB_PedidosStatus pedSt ON pedSt.Cod = ped.Status ");
            // Order rows are already items (CTE_Pedidos), so products join straight from
            // ped.CodProdutos with no items table.
            if (produto)
                sql.AppendLine(JoinProdutos("ped.CodProdutos", agrupamento == AgrupamentoIndicadorPedidos.GrupoProduto, agrupamento == AgrupamentoIndicadorPedidos.Categoria, agrupamento == AgrupamentoIndicadorPedidos.MarcaProduto));

            return sql.ToString();
        }

        /// <summary>
        /// Inside CTE_BancosCaixa, after the movement's cost-centre shares (fcc): the cost centre and
        /// its sub-centre when they are grouped or filtered on.
        /// </summary>
        public string MontaLeftOuterJoin(AgrupamentoIndicadorFinanceiro agrupamento, MV_VinculosFinanceiroMovimentacaoRegimeCaixa vinculos)
        {
            // Nothing is joined unless cost centres are grouped or filtered; the fcc alias has to
            // exist already in the enclosing CTE text.
            if (agrupamento != AgrupamentoIndicadorFinanceiro.CentrosDeCusto && !vinculos.VincularCentroDeCusto)
                return string.Empty;

            // Linha puts the second join on its own line, like the AppendLine output of the other
            // builders.
            return " LEFT OUTER JOIN TAB_CentrosCusto cc ON cc.Cod = fcc.CodCentrosCusto "
                + Linha() + " LEFT OUTER JOIN TAB_SubCentrosCusto subCC ON subCC.Cod = fcc.CodSubCentrosCusto ";
        }

        private static string JoinProdutos(string campoProduto, bool grupo, bool categoria, bool marca)
        {
            var sql = new StringBuilder();
            // The product table is always joined; the description tables after it depend on the
            // three flags.
            sql.AppendLine(" LEFT OUTER JOIN TAB_Produtos prod ON prod.Cod = " + campoProduto + " ");
            if (grupo) sql.AppendLine(" LEFT OUTER JOIN TAB_ProdutosGrupos grp ON grp.Cod = prod.CodProdutosGrupos ");
            if (categoria) sql.AppendLine(" LEFT OUTER JOIN TAB_Categorias cat ON cat.Cod = prod.CodCategorias ");
            if (marca) sql.AppendLine(" LEFT OUTER JOIN TAB_ProdutosMarcas marca ON marca.Cod = prod.CodProdutosMarcas ");
            return sql.ToString();
        }

        /// <summary>
        /// Same separator that AppendLine adds.
        /// </summary>
        private static string Linha() => System.Environment.NewLine;

        #endregion

        #region Condições

        /// <summary>
        /// The indicator's conditions: the values of one kind are alternatives (IN), the kinds all
        /// apply (AND). The invoice and order kinds that are flags (sale, purchase, return, service)
        /// are alternatives of one another.
        /// </summary>
        public string MontaCondicao(TAB_IndicadoresNew indicador)
        {
            // Conditions sharing a Chave form one group, so several stored rows of one kind become
            // a single IN list.
            var condicoes = indicador.TAB_IndicadoresNewCondicoes.GroupBy(c => c.Chave).ToList();
            var sql = new StringBuilder();
            var marcas = new List<string>();

            foreach (var condicao in condicoes)
            {
                var valores = condicao.Select(c => c.Valor).ToList();
                // Stays null for flag kinds and for keys no case handles, so those add no AND
                // clause of their own.
                string clausula = null;

                switch (indicador.FonteDados)
                {
                    case FonteDados.NotasValor:
                    case FonteDados.NotasQuantidade:
                        switch ((CondicoesNotas)condicao.Key)
                        {
                            case CondicoesNotas.Empresa: clausula = Em("nt.CodEmpresas", valores); break;
                            case CondicoesNotas.NaturezaOperacao: clausula = Em("nt.CodNaturezaOperacao", valores); break;
                            // Flag kinds ignore their stored values: only the key's presence
                            // matters, and the test goes into marcas for the shared OR.
                            case CondicoesNotas.VendaMercadorias: marcas.Add("nt.VendaMercadorias = 1"); break;
                            case CondicoesNotas.CompraMercadorias: marcas.Add("nt.CompraMercadorias = 1"); break;
                            case CondicoesNotas.DevolucaoNotaOrigem: marcas.Add("nt.DevolucaoNotaOrigem = 1"); break;
                            case CondicoesNotas.PrestacaoServicos: marcas.Add("nt.PrestacaoServicos = 1"); break;
                            case CondicoesNotas.AquisicaoServicos: marcas.Add("nt.AquisicaoServicos = 1"); break;
                            case CondicoesNotas.Cliente: clausula = Em("nt.CodClientes", valores); break;
                            // City and state conditions use a subquery on clients, so they need
                            // none of the cli or cid joins.
                            case CondicoesNotas.Cidade: clausula = "nt.CodClientes IN (SELECT Cod FROM TAB_Clientes WHERE " + Em("CodCidades", valores) + ")"; break;
                            case CondicoesNotas.Estado: clausula = "nt.CodClientes IN (SELECT c.Cod FROM TAB_Clientes c INNER JOIN TAB_Cidades ci ON ci.Cod = c.CodCidades WHERE " + EmTexto("ci.Estado", valores) + ")"; break;
                            case CondicoesNotas.Vendedor: clausula = Em("nt.CodVendedor", valores); break;
                            // Product-based invoice conditions use EXISTS over the items: an
                            // invoice passes when at least one item matches, and the outer rows
                            // are not multiplied by items.
                            case CondicoesNotas.Produto: clausula = ItemNota(Em("i.CodProdutos", valores)); break;
                            // Produces the same text Em would, with Inteiros building the list.
                            case CondicoesNotas.Grupo: clausula = ItemNota("p.CodProdutosGrupos IN (" + Inteiros(valores) + ")"); break;
                            case CondicoesNotas.Categoria: clausula = ItemNota(Em("p.CodCategorias", valores)); break;
                            case CondicoesNotas.Marca: clausula = ItemNota(Em("p.CodProdutosMarcas", valores)); break;
                            case CondicoesNotas.GrupoSimilaridade: clausula = ItemNota(EmTexto("p.GrupoSimilaridade", valores)); break;
                            // The cost-centre condition checks the shares table directly,
                            // independent of whether CTE_CentroCusto is joined.
                            case CondicoesNotas.CentrosdeCusto: clausula = "EXISTS (SELECT 1 FROM TAB_NotasCentrosCusto ncc WHERE ncc.CodNotas = nt.Cod AND " + Em("ncc.CodCentrosCusto", valores) + ")"; break;
                        }
                        break;
                    case FonteDados.PedidosValor:
                    case FonteDados.PedidosQuantidade:
                        switch ((CondicoesPedidos)condicao.Key)
                        {
                            case CondicoesPedidos.Empresa: clausula = Em("ped.CodEmpresas", valores); break;
                            case CondicoesPedidos.NaturezaOperacao: clausula = Em("ped.CodNaturezaOperacao", valores); break;
                            // Order sale and purchase flags live on the nature of operation, so
                            // they test it through a subquery; they still go into the shared OR.
                            case CondicoesPedidos.VendaMercadorias: marcas.Add("ped.CodNaturezaOperacao IN (SELECT Cod FROM TAB_NaturezaOperacao WHERE VendaMercadorias = 1)"); break;
                            case CondicoesPedidos.CompraMercadorias: marcas.Add("ped.CodNaturezaOperacao IN (SELECT Cod FROM TAB_NaturezaOperacao WHERE CompraMercadorias = 1)"); break;
                            case CondicoesPedidos.Cliente: clausula = Em("ped.CodClientes", valores); break;
                            case CondicoesPedidos.Cidade: clausula = "ped.CodClientes IN (SELECT Cod FROM TAB_Clientes WHERE " + Em("CodCidades", valores) + ")"; break;
                            case CondicoesPedidos.Estado: clausula = "ped.CodClientes IN (SELECT c.Cod FROM TAB_Clientes c INNER JOIN TAB_Cidades ci ON ci.Cod = c.CodCidades WHERE " + EmTexto("ci.Estado", valores) + ")"; break;
                            case CondicoesPedidos.Vendedor: clausula = Em("ped.CodVendedores", valores); break;
                            case CondicoesPedidos.VendedorAuxiliar: clausula = Em("ped.CodVendedoresAuxiliar", valores); break;
                            // Order rows carry the product, so product conditions test
                            // ped.CodProdutos directly or through a subquery on TAB_Produtos.
                            case CondicoesPedidos.Produto: clausula = Em("ped.CodProdutos", valores); break;
                            case CondicoesPedidos.Grupo: clausula = "ped.CodProdutos IN (SELECT Cod FROM TAB_Produtos WHERE " + Em("CodProdutosGrupos", valores) + ")"; break;
                            case CondicoesPedidos.Categoria: clausula = "ped.CodProdutos IN (SELECT Cod FROM TAB_Produtos WHERE " + Em("CodCategorias", valores) + ")"; break;
                            case CondicoesPedidos.Marca: clausula = "ped.CodProdutos IN (SELECT Cod FROM TAB_Produtos WHERE " + Em("CodProdutosMarcas", valores) + ")"; break;
                            case CondicoesPedidos.GrupoSimilaridade: clausula = "ped.CodProdutos IN (SELECT Cod FROM TAB_Produtos WHERE " + EmTexto("GrupoSimilaridade", valores) + ")"; break;
                            case CondicoesPedidos.TipoPedido: clausula = Em("ped.Tipo", valores); break;
                            case CondicoesPedidos.StatusPedido: clausula = Em("ped.Status", valores); break;
                        }
                        break;
                    case FonteDados.FinanceiroMovimentacaoRegimeCaixa:
                        switch ((CondicoesFinanceiro)condicao.Key)
                        {
                            case CondicoesFinanceiro.Empresa: clausula = Em("bc.CodEmpresas", valores); break;
                            case CondicoesFinanceiro.CentrosdeCusto: clausula = Em("bc.CodCentrosCusto", valores); break;
                            case CondicoesFinanceiro.PlanoContas: clausula = Em("bc.CodPlanoContas", valores); break;
                            // Financial grouping codes are text, so EmTexto quotes them.
                            case CondicoesFinanceiro.PlanoContas_AgrupamentoFinanceiro: clausula = EmTexto("bc.AgrupamentoFinanceiro", valores); break;
                            // Each account-type kind adds one TipoDespesa test; several selected
                            // types are OR-ed into a single clause at the end.
                            case CondicoesFinanceiro.PlanoContas_CustosVariaveis: marcas.Add("bc.TipoDespesa = 0"); break;
                            case CondicoesFinanceiro.PlanoContas_CustosFixos: marcas.Add("bc.TipoDespesa = 1"); break;
                            case CondicoesFinanceiro.PlanoContas_Receitas: marcas.Add("bc.TipoDespesa = 3"); break;
                            case CondicoesFinanceiro.PlanoContas_OutrasReceitas: marcas.Add("bc.TipoDespesa = 4"); break;
                            case CondicoesFinanceiro.PlanoContas_CustosFinanceiros: marcas.Add("bc.TipoDespesa = 5"); break;
                            case CondicoesFinanceiro.PlanoContas_Despesas: marcas.Add("bc.TipoDespesa = 6"); break;
                            case CondicoesFinanceiro.PlanoContas_Investimentos: marcas.Add("bc.TipoDespesa = 7"); break;
                            case CondicoesFinanceiro.PlanoContas_ReceitaFinanceira: marcas.Add("bc.TipoDespesa = 8"); break;
                            case CondicoesFinanceiro.PlanoContas_ReceitaInvestimentos: marcas.Add("bc.TipoDespesa = 9"); break;
                        }
                        break;
                }

                // Every clause begins with AND, so the output has to follow a WHERE that already
                // holds at least one test.
                if (!string.IsNullOrEmpty(clausula))
                    sql.AppendLine(" AND " + clausula + " ");
            }

            // Example: invoice conditions Empresa with values converting to 1 and 2, plus
            // VendaMercadorias and DevolucaoNotaOrigem, give ' AND nt.CodEmpresas IN (1,2) ' and
            // then ' AND (nt.VendaMercadorias = 1 OR nt.DevolucaoNotaOrigem = 1) '.
            if (marcas.Count > 0)
                sql.AppendLine(" AND (" + string.Join(" OR ", marcas) + ") ");

            // With no conditions, or a source no case above handles, the result is an empty
            // string.
            return sql.ToString();
        }

        private static string ItemNota(string condicaoItem)
        {
            // Aliases i and p keep the subquery apart from the outer it and prod joins; i.CodNotas
            // = nt.Cod ties it to the current invoice.
            return "EXISTS (SELECT 1 FROM TAB_NotasItens i INNER JOIN TAB_Produtos p ON p.Cod = i.CodProdutos WHERE i.CodNotas = nt.Cod AND " + condicaoItem + ")";
        }

        private static string Inteiros(IEnumerable<string> valores)
        {
            // Every value passes through ConversorHelper.Int before it reaches the SQL text, and
            // Distinct drops repeats: two stored rows that both convert to 5 give '5' once.
            var codigos = valores.Select(v => ConversorHelper.Int(v)).Distinct().ToList();
            // An empty list becomes NULL, since an empty IN () is not valid SQL; col IN (NULL)
            // matches no row, so such a condition selects nothing.
            return codigos.Count == 0 ? "NULL" : string.Join(",", codigos);
        }

        /// <summary>
        /// Numeric IN test, e.g. campo IN (3,7).
        /// </summary>
        private static string Em(string campo, IEnumerable<string> valores) => campo + " IN (" + Inteiros(valores) + ")";

        private static string EmTexto(string campo, IEnumerable<string> valores)
        {
            // Each value is wrapped in single quotes with inner quotes doubled and null taken as
            // empty, so D'X becomes 'D''X'.
            return campo + " IN (" + string.Join(",", valores.Select(v => "'" + (v ?? string.Empty).Replace("'", "''") + "'")) + ")";
        }

        #endregion

        #region CTEs

        /// <summary>
        /// CTE_ValoresProdutos: one row per invoice with its value composed from its items by the
        /// indicator's formula (selecao), in the columns the invoice query reads. With
        /// naturezaOperacao only sales, services and returns of sales count, as in the main query.
        /// </summary>
        public string MontaCTEValoresProdutos(string selecao, bool naturezaOperacao)
        {
            // The same list is selected and grouped, so each invoice yields one row under the
            // column names the invoice query reads as nt.
            const string colunas = "nt.Cod, nt.DataEmissao, nt.Situacao, nt.Tipo, nt.CodEmpresas, nt.CodClientes, nt.CodVendedor, nt.CodNaturezaOperacao, "
                + "nt.VendaMercadorias, nt.PrestacaoServicos, nt.DevolucaoNotaOrigem, nt.CompraMercadorias, nt.AquisicaoServicos, nt.VendaEntregaFutura, nt.DevolucaoCompraVendaEntregaFutura";

            var sql = new StringBuilder();
            // No WITH and no leading comma are written here, so the caller adds whichever its
            // position needs.
            sql.AppendLine(" CTE_ValoresProdutos AS ( ");
            sql.AppendLine("   SELECT " + colunas + ", ");
            // The formula sits beside a GROUP BY over item rows, so it has to be an aggregate over
            // the it columns; an empty formula gives 0.0.
            sql.AppendLine("   " + (string.IsNullOrWhiteSpace(selecao) ? "0.0" : selecao) + " AS Valor, ");
            // Fixed at 0.0 so the CTE offers the same ValorDevolucao column as the invoice and
            // cost-centre rows.
            sql.AppendLine("   0.0 AS ValorDevolucao, ");
            sql.AppendLine("   SUM(ISNULL(it.QuantidadeLiquida, 0)) AS QuantidadeLiquida ");
            sql.AppendLine("   FROM [est].TAB_Notas nt ");
            // The inner join drops invoices that have no items.
            sql.AppendLine("   INNER JOIN TAB_NotasItens it ON it.CodNotas = nt.Cod ");
            sql.AppendLine("   WHERE nt.Situacao = 'N' ");
            if (naturezaOperacao)
                sql.AppendLine("   AND (nt.VendaMercadorias = 1 OR nt.PrestacaoServicos = 1 OR (nt.DevolucaoNotaOrigem = 1 AND nt.Tipo = 0)) ");
            sql.AppendLine("   GROUP BY " + colunas + " ");
            sql.AppendLine(" ) ");
            return sql.ToString();
        }

        /// <summary>
        /// CTE_CentroCusto: the invoices' cost-centre shares with the centre's name; after another CTE
        /// it starts with the comma that separates them.
        /// </summary>
        public string MontaCTECentroCusto(bool possuiCTEAnterior)
        {
            var sql = new StringBuilder();
            // Without a previous CTE only a space is written, so the caller adds WITH.
            sql.AppendLine((possuiCTEAnterior ? " , " : " ") + "CTE_CentroCusto AS ( ");
            // CodItem repeats the share's Cod, which MontaGroupBy groups on to keep each share its
            // own row; a missing centre is labelled 'Nenhum' and a missing value counts as 0.
            sql.AppendLine("   SELECT ncc.Cod, ncc.Cod AS CodItem, ncc.CodNotas, ncc.CodCentrosCusto, ISNULL(cc.Descricao, 'Nenhum') AS CentroCusto, ");
            sql.AppendLine("   ISNULL(ncc.Valor, 0) AS Valor, 0.0 AS ValorDevolucao ");
            sql.AppendLine("   FROM TAB_NotasCentrosCusto ncc ");
            sql.AppendLine("   LEFT OUTER JOIN TAB_CentrosCusto cc ON cc.Cod = ncc.CodCentrosCusto ");
            sql.AppendLine(" ) ");
            return sql.ToString();
        }

        /// <summary>
        /// CTE_Pedidos: one row per order item, with the order's columns the order query reads. The
        /// quantity is the ordered one, or what is still to deliver (SaldoPedido); the item's values
        /// follow that share of its quantity.
        /// </summary>
        public string MontaCTEPedidos(ConsiderarValoresPedido considerarValoresPedido)
        {
            // quantidade is an SQL expression reused in every value column below.
            var quantidade = considerarValoresPedido == ConsiderarValoresPedido.SaldoPedido
                ? "(ISNULL(pit.Quantidade, 0) - ISNULL(pit.QuantidadeEntregue, 0))"
                : "ISNULL(pit.Quantidade, 0)";
            // Example: ordered 10, delivered 4, SaldoPedido: quantidade is 6 and parte is 6/10 =
            // 0.6, so ValorProduto is unit value times 6 and discount and taxes are 0.6 of the
            // item's; with ordered quantity 0 parte is 0, avoiding a division by zero.
            var parte = "(CASE WHEN ISNULL(pit.Quantidade, 0) = 0 THEN 0 ELSE " + quantidade + " / pit.Quantidade END)";

            var sql = new StringBuilder();
            // Opens with WITH, so this CTE must come first and any CTE built after it needs its
            // comma flag set.
            sql.AppendLine(" WITH CTE_Pedidos AS ( ");
            sql.AppendLine("   SELECT p.Cod, p.Data, p.Situacao, p.Status, p.Tipo, p.CodEmpresas, p.CodClientes, p.CodNaturezaOperacao, p.CodCentrosCusto, ");
            sql.AppendLine("   p.CodFuncionarios AS CodVendedores, p.CodFuncionariosAuxiliar AS CodVendedoresAuxiliar, pit.CodProdutos, ");
            sql.AppendLine("   " + quantidade + " AS Quantidade, ");
            sql.AppendLine("   ISNULL(pit.ValorUnidade, 0) * " + quantidade + " AS ValorProduto, ");
            // The discount is the gap between list value (unit value times ordered quantity) and
            // the stored total, scaled by parte.
            sql.AppendLine("   (ISNULL(pit.ValorUnidade, 0) * ISNULL(pit.Quantidade, 0) - ISNULL(pit.ValorTotal, 0)) * " + parte + " AS ValorDesconto, ");
            sql.AppendLine("   ISNULL(pit.ValorICMSST, 0) * " + parte + " AS ValorICMSST, ");
            sql.AppendLine("   ISNULL(pit.ValorICMSFCPST, 0) * " + parte + " AS ValorICMSFCPST, ");
            sql.AppendLine("   ISNULL(pit.ValorIPI, 0) * " + parte + " AS ValorIPI, ");
            // Commercial values are per unit, so they multiply by quantidade rather than by parte.
            sql.AppendLine("   ISNULL(pit.ValorComercial, 0) * " + quantidade + " AS ValorComercial, ");
            sql.AppendLine("   ISNULL(pit.ValorMedioComercial, 0) * " + quantidade + " AS ValorMedioComercial ");
            sql.AppendLine("   FROM TAB_Pedidos p ");
            sql.AppendLine("   INNER JOIN TAB_PedidosItens pit ON pit.CodPedidos = p.Cod ");
            sql.AppendLine(" ) ");
            return sql.ToString();
        }

        /// <summary>
        /// Regroups a query grouped by product group at the given level of the group tree: each
        /// group counts under its ancestor at that level (level 1 = the root). The tree is walked by a
        /// recursive CTE; after another CTE it starts with the separating comma.
        /// </summary>
        public string AgrupaQueryPorNivelPosicaoProdutosGrupos(string sqlPrincipal, int posicaoNivel, bool possuiCTE)
        {
            var sql = new StringBuilder();
            // Leading comma when another CTE precedes; otherwise the caller must add WITH.
            sql.AppendLine((possuiCTE ? " , " : " ") + "CTE_GruposProdutos AS ( ");
            // Anchor: groups with no parent (null or 0) are level 1 and are their own CodRaiz.
            sql.AppendLine("   SELECT g.Cod, g.Cod AS CodRaiz, g.Descricao, 1 AS Nivel FROM TAB_ProdutosGrupos g WHERE ISNULL(g.CodGrupoPai, 0) = 0 ");
            sql.AppendLine("   UNION ALL ");
            // A child whose parent sits below the target level keeps its own code and name; deeper
            // ones inherit the parent's. With posicaoNivel 2: root A stays A, its child B (parent
            // level 1) stays B, and B's child C (parent level 2) inherits B, so C counts under B.
            sql.AppendLine("   SELECT f.Cod, CASE WHEN p.Nivel < " + posicaoNivel + " THEN f.Cod ELSE p.CodRaiz END, ");
            sql.AppendLine("   CASE WHEN p.Nivel < " + posicaoNivel + " THEN f.Descricao ELSE p.Descricao END, p.Nivel + 1 ");
            sql.AppendLine("   FROM TAB_ProdutosGrupos f INNER JOIN CTE_GruposProdutos p ON p.Cod = f.CodGrupoPai ");
            sql.AppendLine(" ) ");
            // Meta comes back as 0.0 on this path; sqlPrincipal has to expose Valor and
            // CodAgrupamento.
            sql.AppendLine(" SELECT SUM(q.Valor) AS Valor, gp.CodRaiz AS CodAgrupamento, gp.Descricao AS Agrupamento, 0.0 AS Meta ");
            sql.AppendLine(" FROM ( " + sqlPrincipal + " ) q ");
            // Both sides are cast to text because CodAgrupamento can be text (empty when there is
            // no grouping); the inner join drops rows whose code matches no group.
            sql.AppendLine(" INNER JOIN CTE_GruposProdutos gp ON CAST(gp.Cod AS VARCHAR(20)) = CAST(q.CodAgrupamento AS VARCHAR(20)) ");
            // Grouping by CodRaiz sums every descendant into its ancestor at the chosen level.
            sql.AppendLine(" GROUP BY gp.CodRaiz, gp.Descricao ");
            return sql.ToString();
        }

        #endregion
    }
}
