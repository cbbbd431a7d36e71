/// <summary>
/// Relatórios de Estoque > Posição de Estoque
///
/// Executa SQL de acordo com o tipo de análise carregando grupos,
/// marcas ou categorias junto com a quantidade em estoque e valor total.
/// </summary>
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Estoques.ModelView;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using System;
using System.Data;
using System.Linq;
using System.Text;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Estoques.Posicao
{
    /// <summary>
    /// Composes one T-SQL batch out of common table expressions and runs it. The ProdutosEstoque
    /// CTE comes first, analysis-specific CTEs follow, and the final SELECT returns summary rows
    /// for the chosen level, united with product rows. Every private builder reads the filters
    /// stored by CarregaDados, so they only make sense during that call, and two calls on one
    /// instance share the same fields.
    /// </summary>
    public class Posicao
    {
        /// <summary>
        /// Used to execute the final batch and also, while the text is being composed, to run
        /// lookup queries that turn products and free-text searches into brand or category codes.
        /// </summary>
        DataBaseEntities _db = null;
        /// <summary>
        /// Filters of the current CarregaDados call. All builders read it, so it must be assigned
        /// before any of them runs.
        /// </summary>
        MV_Filtros _filtros = null;
        /// <summary>
        /// Buffer for the batch being composed. It is recreated on each CarregaDados call so text
        /// from an earlier request is not carried over.
        /// </summary>
        StringBuilder _sqlGeral = null;

        public Posicao(DataBaseEntities db = null)
        {
            // Uses the caller's context when one is given, so the report can share it; otherwise
            // it creates its own.
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Carrega os dados da posição de estoque de acordo com os filtros informados.
        /// Retorna DataTable com colunas: Cod, CodProdutos, Descricao, [Referencia], [Marca],
        /// [Categoria], CodGrupoPai, TotalEstoque, Total, P0..Pn
        /// </summary>
        public DataTable CarregaDados(MV_Filtros mvFiltros)
        {
            // The filters are stored before the switch because every RetornaSQL* method and
            // MontaSQL_PainelEstoques below reads _filtros instead of taking it as a parameter.
            _filtros   = mvFiltros;
            _sqlGeral  = new StringBuilder();

            // Order matters. RetornaSQLProdutosEstoque opens with "With" and every later CTE
            // begins with a comma, so it must be appended first, then the analysis-specific CTEs,
            // and only then the SELECT statements that use them. For an Analise value not listed
            // here nothing is appended, and an empty command text reaches GerarTabela.
            switch (mvFiltros.Analise)
            {
                // Grupo lists the child groups of CodGrupoPai with their subtree totals, followed
                // by the products assigned directly to CodGrupoPai. Example: CodGrupoPai 0 lists
                // groups whose parent code is 0, plus products whose group code is 0.
                case Enumerados.Analise.Grupo:
                    _sqlGeral.AppendLine(RetornaSQLProdutosEstoque());
                    _sqlGeral.AppendLine(RetornaSQLGruposEstoque());
                    _sqlGeral.AppendLine(RetornaSQLProdutosPais());
                    // UNION ALL needs both SELECTs to have the same number of columns with
                    // compatible types. For that reason RetornaSQLProdutosPais and
                    // RetornaSQLProdutos emit the optional columns under the same flags and the
                    // same P columns.
                    _sqlGeral.AppendLine(" UNION ALL ");
                    _sqlGeral.AppendLine(RetornaSQLProdutos());
                    break;

                // Produto emits no summary rows, only a flat list of every product that passed the
                // ProdutosEstoque filters.
                case Enumerados.Analise.Produto:
                    _sqlGeral.AppendLine(RetornaSQLProdutosEstoque());
                    _sqlGeral.AppendLine(RetornaSQLProdutos());
                    break;

                // Marca reads CodGrupoPai as the selected brand code. At 0 (top level) the brand
                // summary rows are emitted together with products. At any other value only that
                // brand's products are returned, and a negative value selects products without a
                // brand.
                case Enumerados.Analise.Marca:
                    _sqlGeral.AppendLine(RetornaSQLProdutosEstoque());
                    _sqlGeral.AppendLine(RetornaSQLMarcasEstoque());
                    if (mvFiltros.CodGrupoPai == 0)
                    {
                        _sqlGeral.AppendLine(RetornaSQLProdutosPais());
                        _sqlGeral.AppendLine(" UNION ALL ");
                    }
                    _sqlGeral.AppendLine(RetornaSQLProdutos());
                    break;

                // Same scheme as Marca, with CodGrupoPai read as a category code.
                case Enumerados.Analise.Categoria:
                    _sqlGeral.AppendLine(RetornaSQLProdutosEstoque());
                    _sqlGeral.AppendLine(RetornaSQLCategoriasEstoque());
                    if (mvFiltros.CodGrupoPai == 0)
                    {
                        _sqlGeral.AppendLine(RetornaSQLProdutosPais());
                        _sqlGeral.AppendLine(" UNION ALL ");
                    }
                    _sqlGeral.AppendLine(RetornaSQLProdutos());
                    break;
            }

            return _db.GerarTabela(_sqlGeral.ToString(), "tab");
        }

        #region Colunas dinâmicas por empresa

        /// <summary>
        /// Monta colunas dinâmicas para cada empresa selecionada.
        /// </summary>
        private string MontaSQL_PainelEstoques(int tipo, string aliasTabela = "", string campoComparacao = "CodProdutosGrupos")
        {
            string colunas = string.Empty;
            // The sanitized company list sets the number and order of the P columns. Every call
            // walks the same list, so P0..Pn name the same company in every CTE and SELECT.
            // Example: CodEmpresas "1, 3,x" becomes "1,3", giving P0 for company 1 and P1 for
            // company 3. An empty or all-invalid list still yields one empty entry from Split, and
            // so one P0 column.
            var empresas = SanitizaCodigos(_filtros.CodEmpresas).Split(',').ToList();
            int i = 0;

            foreach (var codEmp in empresas)
            {
                // tipo picks the form of the fragment, and only form 3 uses aliasTabela. Each
                // fragment starts with a comma, so it must be placed after at least one column
                // already written.
                switch (tipo)
                {
                    case 1: // SELECT total por empresa
                        // Form 1 writes a current-stock subquery for product p.Cod, one per
                        // company, inside ProdutosEstoque. The other forms only sum or pass along
                        // the columns created here.
                        colunas += string.Format(" , ({0}) as P{1} {2}",
                            new ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Estoque(_db)
                                .EstoqueAtualSQL(codEmp, _filtros.TipoEstoque, "p.Cod", "", "", true, "", "", "", false, false),
                            i, Environment.NewLine);
                        break;
                    case 2: // SUM por empresa
                        // Form 2 sums over alias p, the ProdutosEstoque join used by the *Estoque
                        // CTEs grouped per entity.
                        colunas += string.Format(" , sum(p.P{0}) as P{1} {2}", i, i, Environment.NewLine);
                        break;
                    case 3: // ISNULL em CTE
                        // Example: alias "g" and i = 0 give " , ISNULL(g.P0, 0) as P0", so an
                        // entity without products of its own carries 0 instead of NULL into the
                        // totals.
                        colunas += string.Format(" , ISNULL({0}.P{1}, 0) as P{2} {3}", aliasTabela, i, i, Environment.NewLine);
                        break;
                    case 4: // SUM no agrupador final
                        // Form 4 writes an unqualified sum, used by the RootCod grouping in
                        // RetornaSQLProdutosPais.
                        colunas += string.Format(" , sum(P{0}) As P{1} {2}", i, i, Environment.NewLine);
                        break;
                    case 5: // passagem direta nas folhas
                        // Form 5 lets product rows take each company's value from ProdutosEstoque
                        // unchanged.
                        colunas += string.Format(" , P{0} as P{1} {2}", i, i, Environment.NewLine);
                        break;
                    case 6: // et.P{i} nas folhas/filhos
                        colunas += string.Format(" , et.P{0} {1}", i, Environment.NewLine);
                        break;
                }
                // i advances once per list entry, so the suffixes run from 0 without gaps.
                i++;
            }
            return colunas;
        }

        #endregion

        #region SQL Analítico — Grupo

        /// <summary>
        /// Hierarquia Grupos + GruposEstoque + GruposEstoqueTotal.
        /// </summary>
        private string RetornaSQLGruposEstoque()
        {
            StringBuilder sqlClausula = new StringBuilder();
            string colunasParciais = string.Empty;

            // Hierarquia de grupos (recursiva)
            sqlClausula.AppendLine(" , Grupos As ( ");
            // The anchor pairs every group with itself as its own ancestor.
            sqlClausula.AppendLine("        SELECT grupo.Cod as CodProdutosGrupos, grupo.Cod as CodGrupoPai ");
            sqlClausula.AppendLine("        FROM TAB_ProdutosGrupos grupo ");
            sqlClausula.AppendLine("        UNION ALL ");
            // The recursive step takes a (descendant, ancestor) pair, finds the ancestor's row and
            // emits (descendant, ancestor's parent). It climbs one level per round until the
            // parent code matches no group row. Example: group 5 under 2 under 1 yields (5,5),
            // (5,2), (5,1).
            sqlClausula.AppendLine("        SELECT m.CodProdutosGrupos, grup.CodGrupoPai ");
            sqlClausula.AppendLine("        FROM tab_produtosgrupos grup ");
            sqlClausula.AppendLine("        INNER JOIN grupos m ON grup.Cod = m.CodGrupoPai ");
            sqlClausula.AppendLine(" ) ");

            // GruposEstoque (grupos que têm produtos)
            sqlClausula.AppendLine(", GruposEstoque As ( ");
            sqlClausula.AppendLine(" Select g.Cod, ");
            sqlClausula.AppendLine(" g.Cod As CodProdutos, ");
            sqlClausula.AppendLine(" g.Descricao, ");
            sqlClausula.AppendLine(" convert(bigint, g.CodGrupoPai) As CodGrupoPai, ");
            // Sums only the products placed directly in g. Amounts of descendant groups are added
            // later through GruposEstoqueTotal. Because of the left join, a group with no direct
            // products gets NULL sums.
            sqlClausula.AppendLine(" sum(p.Total * p.Custo) As TotalEstoque, ");
            sqlClausula.AppendLine(" sum(p.Total) As Total ");
            colunasParciais = MontaSQL_PainelEstoques(2, "", "CodProdutosGrupos");
            sqlClausula.AppendLine(colunasParciais);
            sqlClausula.AppendLine(" From TAB_ProdutosGrupos g ");
            sqlClausula.AppendLine(" Left Outer Join ProdutosEstoque p On p.CodProdutosGrupos = g.Cod ");
            // CROSS APPLY drops any group for which the subquery returns no row. A group is
            // therefore kept only if it, or one of its descendants found through Grupos, has a
            // product in ProdutosEstoque. TOP 1 returns at most one row, so the sums are not
            // multiplied.
            sqlClausula.AppendLine(" Cross Apply (Select Top 1 gg.CodGrupoPai ");
            sqlClausula.AppendLine("              From Grupos gg ");
            sqlClausula.AppendLine("              Inner Join ProdutosEstoque prod on gg.CodProdutosGrupos = prod.CodProdutosGrupos ");
            sqlClausula.AppendLine("              Where gg.CodGrupoPai = g.Cod ");
            sqlClausula.AppendLine("             ) gg ");
            sqlClausula.AppendLine(" Where 1 = 1 ");
            sqlClausula.AppendLine(" Group By g.Cod, g.Descricao, g.CodGrupoPai ");
            sqlClausula.AppendLine(" ) ");

            // GruposEstoqueTotal (recursiva)
            sqlClausula.AppendLine(", GruposEstoqueTotal As ( ");
            // The anchor gives each group RootCod equal to itself. The recursive part adds every
            // child of a row and carries that row's RootCod, so each root ends up with one row for
            // itself and one for each descendant. Example: root 2 with Total 10 and child 5 with
            // Total 4 give rows (2, root 2, 10), (5, root 2, 4) and (5, root 5, 4). Grouped by
            // RootCod, group 2 totals 14.
            sqlClausula.AppendLine(" Select g.Cod, ");
            sqlClausula.AppendLine(" g.Cod As CodProdutos, ");
            sqlClausula.AppendLine(" g.Descricao, ");
            sqlClausula.AppendLine(" g.CodGrupoPai, ");
            // ISNULL turns the NULL sums of groups without direct products into 0.
            sqlClausula.AppendLine(" ISNULL(g.TotalEstoque, 0) As TotalEstoque, ");
            sqlClausula.AppendLine(" ISNULL(g.Total, 0) As Total, ");
            sqlClausula.AppendLine(" g.Cod As RootCod ");
            colunasParciais = MontaSQL_PainelEstoques(3, "g", "CodProdutosGrupos");
            sqlClausula.AppendLine(colunasParciais);
            sqlClausula.AppendLine(" From GruposEstoque g ");
            sqlClausula.AppendLine(" UNION ALL ");
            sqlClausula.AppendLine(" Select a.Cod, ");
            sqlClausula.AppendLine(" a.Cod As CodProdutos, ");
            sqlClausula.AppendLine(" a.Descricao, ");
            sqlClausula.AppendLine(" a.CodGrupoPai, ");
            sqlClausula.AppendLine(" ISNULL(a.TotalEstoque, 0) As TotalEstoque, ");
            sqlClausula.AppendLine(" ISNULL(a.Total, 0) As Total, ");
            sqlClausula.AppendLine(" b.RootCod ");
            colunasParciais = MontaSQL_PainelEstoques(3, "a", "CodProdutosGrupos");
            sqlClausula.AppendLine(colunasParciais);
            sqlClausula.AppendLine(" From GruposEstoque a ");
            // A child is reached only if it is present in GruposEstoque, so a group dropped by the
            // CROSS APPLY also stops the chain below it.
            sqlClausula.AppendLine(" Inner Join GruposEstoqueTotal b On a.CodGrupoPai = b.cod ");
            sqlClausula.AppendLine(" ) ");

            return sqlClausula.ToString();
        }

        #endregion

        #region SQL Analítico — Produtos com estoque

        /// <summary>
        /// CTE ProdutosEstoque — comum a todos os tipos de análise.
        /// </summary>
        private string RetornaSQLProdutosEstoque()
        {
            string colunasParciais = string.Empty;
            StringBuilder sqlClausula = new StringBuilder();

            // Opens the WITH clause, which is why this CTE must be the first text in the batch.
            sqlClausula.AppendLine(" With ProdutosEstoque As (");
            // Example: product 42 gives '10000000' + '42' = '1000000042', converted to the number
            // 1000000042.
            sqlClausula.AppendLine(" Select convert(bigint, '10000000' + convert(varchar,p.Cod)) as Cod, ");
            sqlClausula.AppendLine(" p.Cod as CodProdutos, ");
            if (_filtros.UsarControleReferencias)
                sqlClausula.AppendLine(" p.Referencia, ");
            if (_filtros.UsarControleMarcas)
                sqlClausula.AppendLine(" marca.Descricao as Marca, ");
            if (_filtros.ExibirCategoriaProduto)
                sqlClausula.AppendLine(" cat.Descricao as Categoria, ");

            // Campo de agrupamento por marca ou categoria
            switch (_filtros.Analise)
            {
                case Enumerados.Analise.Marca:
                    // A null or 0 brand becomes -1, matching the 'Sem marca cadastrada' row added
                    // by RetornaSQLMarcasEstoque, so products without a brand still join to a
                    // brand row. Categories are handled the same way in the next case.
                    sqlClausula.AppendLine(" isnull(nullif(p.CodProdutosMarcas, 0), -1) as CodProdutosMarcas, ");
                    break;
                case Enumerados.Analise.Categoria:
                    sqlClausula.AppendLine(" isnull(nullif(p.CodCategorias, 0), -1) as CodCategorias, ");
                    break;
            }

            sqlClausula.AppendLine(" convert(bigint, p.CodProdutosGrupos) as CodProdutosGrupos, ");

            // Custo baseado no tipo de custo configurado
            Estoque es = new Estoque(_db);
            string codEmpresas = SanitizaCodigos(_filtros.CodEmpresas);
            // When MostrarTotalEstoque is off, Custo is 0, so every TotalEstoque computed
            // downstream as Total * Custo is 0 while quantities are still computed.
            if (_filtros.MostrarTotalEstoque)
            {
                switch (_filtros.TipoCusto)
                {
                    case Enumerados.TipoCusto.Custo:
                        sqlClausula.AppendLine(es.SQLCusto(codEmpresas, "p.Cod ", _filtros.TipoEstoque, "", "", 0, "", "") + " as Custo, ");
                        break;
                    case Enumerados.TipoCusto.CustoMedio:
                        sqlClausula.AppendLine(es.SQLCustoMedio(codEmpresas, "p.Cod ", _filtros.TipoEstoque, "", "", 0, "", "") + " as Custo, ");
                        break;
                    case Enumerados.TipoCusto.CustoReposicao:
                        // Replacement cost comes from a stored product column, and a null counts
                        // as 0.
                        sqlClausula.AppendLine(" isnull(p.CustoCotacaoLiquido,0) as Custo, ");
                        break;
                    case Enumerados.TipoCusto.ValorComercial:
                        sqlClausula.AppendLine(es.SQLValorComercial(codEmpresas, "p.Cod ") + " as Custo, ");
                        break;
                }
            }
            else
            {
                sqlClausula.AppendLine(" 0 as Custo, ");
            }

            // Total covers all selected companies in one subquery, and the per-company split
            // follows as P columns. No trailing comma is written here because the P fragments
            // supply their own leading commas.
            sqlClausula.AppendLine(" (" + es.EstoqueAtualSQL(codEmpresas, _filtros.TipoEstoque, "p.Cod", "", "", true, "", "", "", false, false) + ") as Total ");

            // Colunas por empresa
            colunasParciais = MontaSQL_PainelEstoques(1, "", "CodProdutosGrupos");
            sqlClausula.AppendLine(colunasParciais);

            sqlClausula.AppendLine(" FROM TAB_Produtos p ");
            // The brand table is also joined when a free-text search is present, because
            // MontaFiltroPesquisaQualquer receives "marca" as the brand alias.
            if (_filtros.UsarControleMarcas || !string.IsNullOrWhiteSpace(_filtros.FiltroPesquisa))
                sqlClausula.AppendLine(" Left Outer Join TAB_ProdutosMarcas marca on marca.Cod = p.CodProdutosMarcas ");
            if (_filtros.ExibirCategoriaProduto)
                sqlClausula.AppendLine(" Left Outer Join TAB_Categorias cat on cat.Cod = p.CodCategorias ");
            // Only active products are included, and a null Ativo counts as inactive.
            sqlClausula.AppendLine(" WHERE isnull(p.Ativo, 0) = 1 ");

            // The product codes go into the IN list unchanged. CodProdutos must not be null, since
            // Any is called on it.
            if (_filtros.CodProdutos.Any())
                sqlClausula.AppendLine(" AND p.Cod in (" + string.Join(",", _filtros.CodProdutos) + ") ");
            // The category filter is applied only when the code is positive.
            if (_filtros.CodCategorias > 0)
                sqlClausula.AppendLine($" And p.CodCategorias = {_filtros.CodCategorias}");
            if (!string.IsNullOrWhiteSpace(_filtros.CodMarcas))
            {
                // A single code is compared with =, and a comma-separated list uses IN. Both pass
                // through SanitizaCodigos.
                if (_filtros.CodMarcas.Contains(","))
                    sqlClausula.AppendLine(" And p.CodProdutosMarcas in (" + SanitizaCodigos(_filtros.CodMarcas) + ") ");
                else
                    sqlClausula.AppendLine(" And p.CodProdutosMarcas  = " + SanitizaCodigos(_filtros.CodMarcas) + " ");
            }

            if (!string.IsNullOrWhiteSpace(_filtros.FiltroPesquisa))
                new Estoques(_db).MontaFiltroPesquisaQualquer(ref sqlClausula, _filtros, "p", "marca");

            sqlClausula.AppendLine(" ) ");
            return sqlClausula.ToString();
        }

        #endregion

        #region SQL Analítico — Linha totalizadora (pai)

        /// <summary>
        /// Linha resumo do grupo/marca/categoria selecionado no nível acima.
        /// </summary>
        private string RetornaSQLProdutosPais()
        {
            StringBuilder sqlClausula = new StringBuilder();

            // Cod is converted to varchar so it can union with the 'P'-prefixed product Cod. The
            // empty CodProdutos and the '' placeholders keep the columns aligned with
            // RetornaSQLProdutos under the same flags.
            sqlClausula.AppendLine(" Select Convert(varchar, e.Cod) As Cod, ");
            sqlClausula.AppendLine(" '' as CodProdutos, ");
            sqlClausula.AppendLine(" e.Descricao, ");
            if (_filtros.UsarControleReferencias)
                sqlClausula.AppendLine(" '' as Referencia, ");
            if (_filtros.UsarControleMarcas)
                sqlClausula.AppendLine(" '' as Marca, ");
            if (_filtros.ExibirCategoriaProduto)
                sqlClausula.AppendLine(" '' as Categoria, ");
            sqlClausula.AppendLine(" convert(bigint, e.CodGrupoPai) as CodGrupoPai, ");
            // The amounts come from et, which holds the subtree sums, not from e's own direct
            // sums.
            sqlClausula.AppendLine(" ISNULL(et.TotalEstoque, 0) As TotalEstoque, ");
            sqlClausula.AppendLine(" ISNULL(et.Total, 0) As Total ");
            sqlClausula.AppendLine(MontaSQL_PainelEstoques(3, "et", "CodProdutosGrupos"));

            // For Produto no FROM is written; CarregaDados never calls this method for that
            // analysis.
            switch (_filtros.Analise)
            {
                case Enumerados.Analise.Grupo:
                    sqlClausula.AppendLine(" From GruposEstoque e ");
                    break;
                case Enumerados.Analise.Marca:
                    sqlClausula.AppendLine(" From MarcasEstoque e ");
                    break;
                case Enumerados.Analise.Categoria:
                    sqlClausula.AppendLine(" From CategoriasEstoque e ");
                    break;
            }

            // The subquery sums the *EstoqueTotal rows per RootCod, giving each entity its own
            // amount plus those of all its descendants.
            sqlClausula.AppendLine(" Inner Join ( ");
            sqlClausula.AppendLine("    Select RootCod,  ");
            sqlClausula.AppendLine("    sum(TotalEstoque) As TotalEstoque ,  ");
            sqlClausula.AppendLine("    sum(Total) As Total ");
            sqlClausula.AppendLine(MontaSQL_PainelEstoques(4, "", "CodProdutosGrupos"));

            switch (_filtros.Analise)
            {
                case Enumerados.Analise.Grupo:
                    sqlClausula.AppendLine("    From GruposEstoqueTotal ");
                    sqlClausula.AppendLine("    Group By RootCod ");
                    sqlClausula.AppendLine(" ) As et On e.Cod = et.RootCod ");
                    // Grupo lists the direct children of the selected group. With CodGrupoPai 0 it
                    // lists groups whose parent code is 0.
                    sqlClausula.AppendLine($" WHERE e.CodGrupoPai = {_filtros.CodGrupoPai}");
                    break;
                case Enumerados.Analise.Marca:
                    sqlClausula.AppendLine("    From MarcasEstoqueTotal ");
                    sqlClausula.AppendLine("    Group By RootCod ");
                    sqlClausula.AppendLine(" ) As et On e.Cod = et.RootCod ");
                    // CarregaDados calls this for brands only when CodGrupoPai is 0, so no WHERE
                    // is added and every row of MarcasEstoque is listed.
                    if (_filtros.CodGrupoPai != 0)
                        sqlClausula.AppendLine($" WHERE e.Cod = {_filtros.CodGrupoPai}");
                    break;
                case Enumerados.Analise.Categoria:
                    sqlClausula.AppendLine("    From CategoriasEstoqueTotal ");
                    sqlClausula.AppendLine("    Group By RootCod ");
                    sqlClausula.AppendLine(" ) As et On e.Cod = et.RootCod ");
                    if (_filtros.CodGrupoPai != 0)
                        sqlClausula.AppendLine($" WHERE e.Cod = {_filtros.CodGrupoPai}");
                    break;
            }

            return sqlClausula.ToString();
        }

        #endregion

        #region SQL Analítico — Produtos folha

        /// <summary>
        /// Produtos dentro do grupo/marca/categoria selecionado.
        /// </summary>
        private string RetornaSQLProdutos()
        {
            StringBuilder sqlClausula = new StringBuilder();

            // Example: product 42 gives Cod 'P42' and CodProdutos '42'. CodGrupoPai is always 0 on
            // these rows.
            sqlClausula.AppendLine(" Select 'P' + convert(varchar,prod.Cod) as Cod, ");
            sqlClausula.AppendLine(" convert(varchar, prod.Cod) as CodProdutos, ");
            sqlClausula.AppendLine(" prod.Descricao as Descricao, ");
            if (_filtros.UsarControleReferencias)
                sqlClausula.AppendLine(" p.Referencia, ");
            if (_filtros.UsarControleMarcas)
                sqlClausula.AppendLine(" p.Marca as Marca, ");
            if (_filtros.ExibirCategoriaProduto)
                sqlClausula.AppendLine(" p.Categoria, ");
            sqlClausula.AppendLine(" convert(bigint, 0) as CodGrupoPai, ");
            // Stock value is quantity times cost, with nulls counted as 0.
            sqlClausula.AppendLine(" IsNULL(p.Total,0) * IsNULL(p.Custo,0) as TotalEstoque, ");
            sqlClausula.AppendLine(" IsNULL(p.Total,0) as Total ");
            sqlClausula.AppendLine(MontaSQL_PainelEstoques(5, "", "CodProdutosGrupos"));
            sqlClausula.AppendLine(" From ProdutosEstoque p  ");
            // The join to TAB_Produtos lets the filters below use the raw group, brand and
            // category codes instead of the -1 codes normalized in ProdutosEstoque.
            sqlClausula.AppendLine(" Inner Join TAB_Produtos prod on p.CodProdutos = prod.Cod ");

            switch (_filtros.Analise)
            {
                case Enumerados.Analise.Grupo:
                    // Only products assigned directly to the selected group appear. Products of
                    // child groups are counted inside the child's summary row instead.
                    sqlClausula.AppendLine($" WHERE prod.CodProdutosGrupos = {_filtros.CodGrupoPai}");
                    break;
                case Enumerados.Analise.Produto:
                    sqlClausula.AppendLine(" WHERE prod.Cod > 0 ");
                    break;
                case Enumerados.Analise.Marca:
                    // A positive code selects exactly that brand. A negative code (the -1 'Sem
                    // marca cadastrada' row) selects products whose brand is null or 0. Zero (top
                    // level) leaves only products with a negative stored brand code.
                    if (_filtros.CodGrupoPai > 0)
                        sqlClausula.AppendLine($" WHERE isnull(prod.CodProdutosMarcas, 0) = {_filtros.CodGrupoPai}");
                    else if (_filtros.CodGrupoPai < 0)
                        sqlClausula.AppendLine(" WHERE isnull(prod.CodProdutosMarcas, 0) = 0 ");
                    else
                        sqlClausula.AppendLine(" WHERE isnull(prod.CodProdutosMarcas, 0) < 0 ");
                    break;
                case Enumerados.Analise.Categoria:
                    // Same three cases as brands, applied to the category code.
                    if (_filtros.CodGrupoPai > 0)
                        sqlClausula.AppendLine($" WHERE isnull(prod.CodCategorias, 0) = {_filtros.CodGrupoPai}");
                    else if (_filtros.CodGrupoPai < 0)
                        sqlClausula.AppendLine(" WHERE isnull(prod.CodCategorias, 0) = 0 ");
                    else
                        sqlClausula.AppendLine(" WHERE isnull(prod.CodCategorias, 0) < 0 ");
                    break;
            }

            return sqlClausula.ToString();
        }

        #endregion

        #region SQL Analítico — Marcas

        /// <summary>
        /// Hierarquia MarcasEstoque (CTE semelhante a Grupos mas para marcas).
        /// </summary>
        private string RetornaSQLMarcasEstoque()
        {
            StringBuilder sqlClausula = new StringBuilder();

            // The brand list gets a synthetic -1 row for products without a brand. UNION, unlike
            // UNION ALL, removes duplicate rows.
            sqlClausula.AppendLine(" , ProdutosMarcas as ( ");
            sqlClausula.AppendLine(" Select Cod, Descricao ");
            sqlClausula.AppendLine(" From TAB_ProdutosMarcas ");
            sqlClausula.AppendLine(" UNION ");
            sqlClausula.AppendLine(" Select -1 as Cod, 'Sem marca cadastrada' as Descricao ");
            sqlClausula.AppendLine(" ) ");

            sqlClausula.AppendLine(", MarcasEstoque as ( ");
            sqlClausula.AppendLine(" Select g.Cod, ");
            sqlClausula.AppendLine(" g.Cod as CodProdutos, ");
            sqlClausula.AppendLine(" g.Descricao, ");
            // Every brand is top level, with CodGrupoPai 0.
            sqlClausula.AppendLine(" convert(bigint, 0) as CodGrupoPai, ");
            sqlClausula.AppendLine(" sum(p.Total * p.Custo  ) as TotalEstoque, ");
            sqlClausula.AppendLine(" sum(p.Total) as Total ");
            sqlClausula.AppendLine(MontaSQL_PainelEstoques(2, "", "CodProdutosMarcas"));
            sqlClausula.AppendLine(" From ProdutosMarcas g ");
            // The inner join keeps only brands that have at least one product in ProdutosEstoque.
            sqlClausula.AppendLine(" Inner Join ProdutosEstoque p on p.CodProdutosMarcas = g.Cod ");
            sqlClausula.AppendLine(" Where 1 = 1 ");

            // The category filter narrows the rows to brands used by products of that category in
            // TAB_Produtos, where Ativo is not checked, with a null or 0 brand read as -1.
            if (_filtros.CodCategorias > 0)
                sqlClausula.AppendLine($" And g.Cod in (Select Distinct isnull(nullif(CodProdutosMarcas, 0), -1) From TAB_Produtos Where CodCategorias In ({_filtros.CodCategorias})) ");
            if (_filtros.CodProdutos.Any())
            {
                // Runs a query at once (ToList) that turns the selected products into their brand
                // codes, null or 0 as -1, and writes them into the IN list. Repeated codes do not
                // change the result of IN.
                var lItens = _db.TAB_Produtos.Where(prod => _filtros.CodProdutos.Contains(prod.Cod)).Select(prod => (prod.CodProdutosMarcas ?? 0) == 0 ? -1 : (prod.CodProdutosMarcas ?? 0)).ToList();
                sqlClausula.AppendLine(" And g.Cod in (" + string.Join(",", lItens) + ")");
            }
            if (!string.IsNullOrWhiteSpace(_filtros.CodMarcas))
                sqlClausula.AppendLine(" And g.Cod In (" + SanitizaCodigos(_filtros.CodMarcas) + ") ");
            if (!string.IsNullOrWhiteSpace(_filtros.FiltroPesquisa))
            {
                string marcasPesquisa = RecuperaMarcasProdutosPesquisaQualquer();
                // An empty search result becomes IN (NULL), which is never true, so no brand row
                // appears and the text never contains an empty IN ().
                sqlClausula.AppendLine(" And g.Cod In (" + (string.IsNullOrEmpty(marcasPesquisa) ? "NULL" : marcasPesquisa) + ") ");
            }
            sqlClausula.AppendLine(" Group By g.Cod, g.Descricao ");
            sqlClausula.AppendLine(" ) ");

            // Same RootCod structure as GruposEstoqueTotal. Here the recursive part joins
            // a.CodGrupoPai, always 0 in MarcasEstoque, to b.Cod.
            sqlClausula.AppendLine(" , MarcasEstoqueTotal as ( ");
            sqlClausula.AppendLine(" Select g.Cod, ");
            sqlClausula.AppendLine(" g.Cod as CodProdutos, ");
            sqlClausula.AppendLine(" g.Descricao, ");
            sqlClausula.AppendLine(" g.CodGrupoPai, ");
            sqlClausula.AppendLine(" ISNULL(g.TotalEstoque, 0) as TotalEstoque, ");
            sqlClausula.AppendLine(" ISNULL(g.Total, 0) as Total, ");
            sqlClausula.AppendLine(" g.Cod As RootCod ");
            sqlClausula.AppendLine(MontaSQL_PainelEstoques(3, "g", "CodProdutosGrupos"));
            sqlClausula.AppendLine(" From MarcasEstoque g ");
            sqlClausula.AppendLine(" UNION ALL ");
            sqlClausula.AppendLine(" Select a.Cod, ");
            sqlClausula.AppendLine(" a.Cod as CodProdutos, ");
            sqlClausula.AppendLine(" a.Descricao, ");
            sqlClausula.AppendLine(" a.CodGrupoPai, ");
            sqlClausula.AppendLine(" ISNULL(a.TotalEstoque, 0) as TotalEstoque, ");
            sqlClausula.AppendLine(" ISNULL(a.Total, 0) as Total, ");
            sqlClausula.AppendLine(" b.RootCod ");
            sqlClausula.AppendLine(MontaSQL_PainelEstoques(3, "a", "CodProdutosGrupos"));
            sqlClausula.AppendLine(" From MarcasEstoque a ");
            sqlClausula.AppendLine(" Inner Join MarcasEstoqueTotal b on a.CodGrupoPai = b.cod ");
            sqlClausula.AppendLine(" ) ");

            return sqlClausula.ToString();
        }

        /// <summary>
        /// Runs a separate query and returns the distinct brand codes of active products that match
        /// the free-text search, null or 0 as -1, joined with commas. It returns an empty string
        /// when nothing matches.
        /// </summary>
        private string RecuperaMarcasProdutosPesquisaQualquer()
        {
            StringBuilder condst = new StringBuilder();

            condst.AppendLine(" Select Distinct isnull(nullif(p.CodProdutosMarcas, 0), -1) As CodProdutosMarcas ");
            condst.AppendLine(" From TAB_Produtos p ");
            condst.AppendLine(" Left Outer Join TAB_ProdutosMarcas marca On marca.Cod = p.CodProdutosMarcas ");
            condst.AppendLine(" Where isnull(p.Ativo, 0) = 1 ");
            // The conditions are appended using aliases p and marca, which is why the brand table
            // is joined above.
            new Estoques(_db).MontaFiltroPesquisaQualquer(ref condst, _filtros, "p", "marca");

            DataTable dt = _db.GerarTabela(condst.ToString(), "tab");
            return string.Join(",", dt.AsEnumerable().Select(x => x.Field<int>("CodProdutosMarcas").ToString()).ToArray());
        }

        #endregion

        #region SQL Analítico — Categorias

        /// <summary>
        /// Hierarquia CategoriasEstoque.
        /// </summary>
        private string RetornaSQLCategoriasEstoque()
        {
            StringBuilder sqlClausula = new StringBuilder();

            // The category list gets a synthetic -1 row for products without a category.
            sqlClausula.AppendLine(" , ProdutosCategorias As ( ");
            sqlClausula.AppendLine(" Select Cod, Descricao ");
            sqlClausula.AppendLine(" From TAB_Categorias ");
            sqlClausula.AppendLine(" UNION ");
            sqlClausula.AppendLine(" Select -1 As Cod, 'Sem categoria cadastrada' as Descricao ");
            sqlClausula.AppendLine(" ) ");

            sqlClausula.AppendLine(", CategoriasEstoque as ( ");
            sqlClausula.AppendLine(" Select g.Cod, ");
            sqlClausula.AppendLine(" g.Cod as CodProdutos, ");
            sqlClausula.AppendLine(" g.Descricao, ");
            sqlClausula.AppendLine(" convert(bigint, 0) as CodGrupoPai, ");
            sqlClausula.AppendLine(" sum(p.Total * p.Custo) as TotalEstoque, ");
            sqlClausula.AppendLine(" sum(p.Total) as Total ");
            sqlClausula.AppendLine(MontaSQL_PainelEstoques(2, "", "CodCategorias"));
            sqlClausula.AppendLine(" From ProdutosCategorias g ");
            // The inner join keeps only categories that have at least one product in
            // ProdutosEstoque.
            sqlClausula.AppendLine(" Inner Join ProdutosEstoque p on p.CodCategorias = g.Cod ");
            sqlClausula.AppendLine(" Where 1 = 1 ");

            // A positive category filter keeps only that category's row.
            if (_filtros.CodCategorias > 0)
                sqlClausula.AppendLine($" And g.Cod = {_filtros.CodCategorias} ");
            if (_filtros.CodProdutos.Any())
            {
                // Same immediate lookup as for brands: the selected products become their category
                // codes, with null or 0 as -1.
                var lItens = _db.TAB_Produtos.Where(prod => _filtros.CodProdutos.Contains(prod.Cod)).Select(prod => (prod.CodCategorias ?? 0) == 0 ? -1 : (prod.CodCategorias ?? 0)).ToList();
                sqlClausula.AppendLine(" And g.Cod in (" + string.Join(",", lItens) + ")");
            }
            // The brand filter narrows the rows to categories used by products of the chosen
            // brands in TAB_Produtos.
            if (!string.IsNullOrWhiteSpace(_filtros.CodMarcas))
                sqlClausula.AppendLine(" And g.Cod in (Select Distinct isnull(nullif(CodCategorias, 0), -1) From TAB_Produtos Where CodProdutosMarcas In (" + SanitizaCodigos(_filtros.CodMarcas) + ")) ");
            if (!string.IsNullOrWhiteSpace(_filtros.FiltroPesquisa))
            {
                string categoriasPesquisa = RecuperaCategoriasProdutosPesquisaQualquer();
                // An empty search result becomes IN (NULL), so no category row appears.
                sqlClausula.AppendLine(" And g.Cod In (" + (string.IsNullOrEmpty(categoriasPesquisa) ? "NULL" : categoriasPesquisa) + ") ");
            }
            sqlClausula.AppendLine(" Group By g.Cod, g.Descricao ");
            sqlClausula.AppendLine(" ) ");

            // Same RootCod structure as GruposEstoqueTotal, with a.CodGrupoPai always 0.
            sqlClausula.AppendLine(" , CategoriasEstoqueTotal as ( ");
            sqlClausula.AppendLine(" Select g.Cod, ");
            sqlClausula.AppendLine(" g.Cod as CodProdutos, ");
            sqlClausula.AppendLine(" g.Descricao, ");
            sqlClausula.AppendLine(" g.CodGrupoPai, ");
            sqlClausula.AppendLine(" ISNULL(g.TotalEstoque, 0) as TotalEstoque, ");
            sqlClausula.AppendLine(" ISNULL(g.Total, 0) as Total, ");
            sqlClausula.AppendLine(" g.Cod As RootCod ");
            sqlClausula.AppendLine(MontaSQL_PainelEstoques(3, "g", "CodProdutosGrupos"));
            sqlClausula.AppendLine(" From CategoriasEstoque g ");
            sqlClausula.AppendLine(" UNION ALL ");
            sqlClausula.AppendLine(" Select a.Cod, ");
            sqlClausula.AppendLine(" a.Cod as CodProdutos, ");
            sqlClausula.AppendLine(" a.Descricao, ");
            sqlClausula.AppendLine(" a.CodGrupoPai, ");
            sqlClausula.AppendLine(" ISNULL(a.TotalEstoque, 0) as TotalEstoque, ");
            sqlClausula.AppendLine(" ISNULL(a.Total, 0) as Total, ");
            sqlClausula.AppendLine(" b.RootCod ");
            sqlClausula.AppendLine(MontaSQL_PainelEstoques(3, "a", "CodProdutosGrupos"));
            sqlClausula.AppendLine(" From CategoriasEstoque a ");
            sqlClausula.AppendLine(" Inner Join CategoriasEstoqueTotal b on a.CodGrupoPai = b.Cod ");
            sqlClausula.AppendLine(" ) ");

            return sqlClausula.ToString();
        }

        /// <summary>
        /// Works like the brand lookup but also joins TAB_Categorias as cat. It returns the
        /// distinct category codes, null or 0 as -1, joined with commas, or an empty string.
        /// </summary>
        private string RecuperaCategoriasProdutosPesquisaQualquer()
        {
            StringBuilder condst = new StringBuilder();

            condst.AppendLine(" Select Distinct isnull(nullif(p.CodCategorias, 0), -1) As CodCategorias ");
            condst.AppendLine(" From TAB_Produtos p ");
            condst.AppendLine(" Left Outer Join TAB_Categorias cat On cat.Cod = p.CodCategorias ");
            condst.AppendLine(" Left Outer Join TAB_ProdutosMarcas marca On marca.cod = p.CodProdutosMarcas ");
            condst.AppendLine(" Where isnull(p.Ativo, 0) = 1 ");
            new Estoques(_db).MontaFiltroPesquisaQualquer(ref condst, _filtros, "p", "marca");

            DataTable dt = _db.GerarTabela(condst.ToString(), "tab");
            return string.Join(",", dt.AsEnumerable().Select(x => x.Field<int>("CodCategorias").ToString()).ToArray());
        }

        #endregion

        /// <summary>
        /// Mantém apenas os códigos numéricos de uma lista separada por vírgulas.
        /// </summary>
        private string SanitizaCodigos(string codigos)
        {
            // Example: " 1, 2,abc,3" gives "1,2,3". int.TryParse also accepts signed values such
            // as "-1". An empty string gives "", and a null argument throws on Split.
            return string.Join(",", codigos.Split(',')
                .Select(x => x.Trim())
                .Where(x => { int n; return int.TryParse(x, out n); }));
        }
    }
}
