/*
 * Builds one LINQ predicate over MV_MovimentacoesItens rows for the stock movements report. It
 * starts from an always-true expression and And-s one condition for each filter field the user
 * filled in. When the user leaves employee, company or payment condition empty, the method adds
 * restrictions drawn from the current user's permissions through Permissao, so an empty filter
 * narrows the rows to what the user may see. Several conditions are correlated subqueries against
 * other _db tables (payment forms, employees, product suppliers, applications, item lots, cost
 * centres), so the expression is meant for the query provider to translate. It reads the filtros
 * and _db fields shared with the rest of the partial class and returns the composed expression to
 * the caller.
 */
using System;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView;
using Jalritor.Util.Report;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using LinqKit;
using System.Web.UI;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CentrosCusto.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    /// <summary>
    /// *** Classe de dominio **** 
    /// Camada de modelo/dominio do sistema. 
    /// 
    /// #:::# Geração de Relatórios de Movimentações #::::#
    ///      
    /// </summary>
    public partial class Movimentacoes
    {
        #region Filtros para busca do relatório 

        /// <summary>
        /// Responsável pela montagem da cláusula "where", ou seja, de acordo com os filtros informados, o where será montado.
        /// </summary>
        private Expression<Func<MV_MovimentacoesItens, bool>> MontaFiltros()
        {
            //cria ma expressão que sempre retorna true no linq, para q possa ser utilizado como filtro sem filtro, caso não tenha filtros pré setados
            Expression<Func<MV_MovimentacoesItens, bool>> columnSelection = PredicateBuilder.True<MV_MovimentacoesItens>();

            //busca as permissões do usuário
            var objPermissoes = new Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Permissao(_db);

            #region natureza operação
            //Filtra as naturezas operação 
            if (filtros.CodNaturezaOperacao == null || filtros.CodNaturezaOperacao.Count == 0)
            {
                //valida se o usuario pode ver apenas a natureza padrao de cada notas    
                var naturezas = objPermissoes.QueryNaturezaOperacaoBloqueadas();

                //adiciona os codigos q serão removidos    
                if (naturezas != null)
                    columnSelection = columnSelection.And(x => naturezas.Contains(x.CodNaturezaOperacao) == false);
            }
            #endregion

            #region funcionário

            // The permission-based employee restriction applies only when no employee is chosen.
            // When employees are chosen, the responsavel comercial block further down restricts to
            // them instead.
            if (filtros.CodFuncionarios == null || filtros.CodFuncionarios.Count == 0)
            {
                // Users whose permission is DeTodosFuncionarios get no employee restriction at
                // all.
                if (this._db.UsuarioPermissoes.PermiteVisualizarRegistrosFuncionarios != PermiteVisualizarRegistrosFuncionarios.DeTodosFuncionarios)
                {
                    // PermissaoFuncionarios supplies both the mode and the QueryFuncionarios set
                    // that the two branches below use.
                    MV_PermissaoUsuarioFuncionarios permissaoFuncionarios = new Permissao(_db).PermissaoFuncionarios();
                    // In DeFuncionariosHabilitados mode the set acts as an allow list: only
                    // movements of listed employees remain.
                    if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                    {
                        columnSelection = columnSelection.And(x => permissaoFuncionarios.QueryFuncionarios.Contains(x.CodFuncionarios));
                    }
                    else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                    {
                        // In BloquearFuncionarios mode the same set acts as a block list. Any
                        // other mode adds no condition.
                        columnSelection = columnSelection.And(x => permissaoFuncionarios.QueryFuncionarios.Contains(x.CodFuncionarios) == false);
                    }
                }
            }
            #endregion

            #region empresa

            // With no company selected, rows are limited to the companies that QueryEmpresas
            // returns for the user.
            if (filtros.CodEmpresas == null || filtros.CodEmpresas.Count == 0)
            {
                //filtra apenas as empresas permitidas ao usuario    
                var queryEmpresas = objPermissoes.QueryEmpresas();
                columnSelection = columnSelection.And(x => queryEmpresas.Contains(x.CodEmpresas));
            }


            // With companies selected, this code uses the explicit list as given and does not
            // intersect it with the permitted companies.
            if (filtros.CodEmpresas != null && filtros.CodEmpresas.Count > 0)
            {
                columnSelection = columnSelection.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));
            }

            #endregion

            #region plano contas
            // Keeps rows whose chart-of-accounts code is one of the selected ones.
            if (filtros.CodPlanoContas != null && filtros.CodPlanoContas.Count > 0)
            {
                columnSelection = columnSelection.And(x => filtros.CodPlanoContas.Contains(x.CodPlanoContas));
            }
            #endregion

            #region cliente 

            // Client codes form an OR group seeded with False, so a row matches only if at least
            // one of the added alternatives holds.
            if (filtros.CodClientes != null && filtros.CodClientes.Count > 0)
            {
                Expression<Func<MV_MovimentacoesItens, bool>> query = PredicateBuilder.False<MV_MovimentacoesItens>();
                query = query.Or(x => filtros.CodClientes.Contains(x.CodClientes));
                // The channel alternative applies only when exactly one client is selected. For
                // example, CodClientes = [10] with MostrarClientesRelacionadosCanal set keeps rows
                // whose CodClientes or CodClientesCanal is 10. With two clients the flag is
                // ignored.
                if (filtros.CodClientes.Count == 1 && filtros.MostrarClientesRelacionadosCanal)
                {
                    query = query.Or(x => filtros.CodClientes.Contains(x.CodClientesCanal));
                }
                // Expand (LinqKit) inlines the OR group into a single tree before it is And-ed
                // into the main predicate.
                columnSelection = columnSelection.And(query.Expand());
            }

            // Only a positive registration code filters. Zero or a negative value means no filter.
            if (filtros.CodClientesInscricoes > 0)
            {
                columnSelection = columnSelection.And(x => x.CodClientesInscricoes == filtros.CodClientesInscricoes);
            }

            #endregion

            #region Estados / Cidades 

            //Filtro pelo estado
            if (filtros.ListaEstados.Any())
            {
                // ListaEstados is dereferenced without a null check, unlike the other lists, so
                // callers supply an empty list when no state is chosen.
                columnSelection = columnSelection.And(x => filtros.ListaEstados.Contains(x.Estado));
            }

            //Filtro pela cidade
            if (filtros.CodCidades != null && filtros.CodCidades.Count > 0)
            {
                // Keeps rows whose city code is in the selected list.
                columnSelection = columnSelection.And(x => filtros.CodCidades.Contains(x.CodCidades));

            }
            #endregion

            //Filtro do modelo
            if (filtros.CodTipologia != null && filtros.CodTipologia.Count > 0)
            {
                // Keeps rows whose CodTipologia is in the selected list.
                columnSelection = columnSelection.And(x => filtros.CodTipologia.Contains(x.CodTipologia));
            }

            #region ramo atividade
            //Filtro da atividade
            if (filtros.CodClientesAtividades != null && filtros.CodClientesAtividades.Count > 0)
            {
                // Keeps rows whose client activity code is in the selected list.
                columnSelection = columnSelection.And(x => filtros.CodClientesAtividades.Contains(x.CodClientesAtividades));
            }
            #endregion

            #region categoria e grupo produtos
            // Filtro categoria de produtos
            if (filtros.CodCategorias > 0)
            {
                // Category is a single code, and only positive values filter.
                columnSelection = columnSelection.And(x => x.CodCategorias == filtros.CodCategorias);
            }

            //Filtro do grupo de produtos
            if (filtros.CodProdutosGrupos != null && filtros.CodProdutosGrupos.Count > 0)
            {
                // Keeps rows whose product group is in the selected list.
                columnSelection = columnSelection.And(x => filtros.CodProdutosGrupos.Contains(x.CodProdutosGrupos));
            }
            #endregion

            #region produto

            //Filtro produtos 
            if (filtros.CodProdutos != null && filtros.CodProdutos.Count > 0)
            {
                // Null product codes are compared as 0. A row matches when either its own product
                // or its kit parent is selected, so kit components appear when the kit is chosen.
                // Example: CodProdutos = [5] keeps a row with CodProdutos 8 and CodProdutosKitPai
                // 5.
                columnSelection = columnSelection.And(x => filtros.CodProdutos.Contains(x.CodProdutos ?? 0) || filtros.CodProdutos.Contains(x.CodProdutosKitPai ?? 0));
            }
            #endregion

            //Filtro de produto por Grupo de similaridade
            if (!string.IsNullOrEmpty(filtros.GrupoSimilaridade))
            {
                // Similarity group is an exact equality match, applied only when the text is not
                // empty.
                columnSelection = columnSelection.And(x => x.GrupoSimilaridade == filtros.GrupoSimilaridade);
            }

            #region marca de produtos
            //Filtro da marca de produtos 
            if (filtros.CodProdutosMarcas != null && filtros.CodProdutosMarcas.Count > 0)
            {
                // Keeps rows whose product brand is in the selected list.
                columnSelection = columnSelection.And(x => filtros.CodProdutosMarcas.Contains(x.CodProdutosMarcas));
            }
            #endregion

            #region Filtra a cultura de produtos 
            //Filtro da cultura de produtos 
            if (filtros.CodCulturas > 0)
            {
                // Culture is a single code, and only positive values filter.
                columnSelection = columnSelection.And(x => x.CodCulturas == filtros.CodCulturas);
            }
            #endregion

            #region condições de pagamento
            //Filtro de condições de pagamentos
            if (filtros.CodCondicoesPagamentos != null && filtros.CodCondicoesPagamentos.Any())
            {
                // With conditions selected, a row's note matches when any of its payment forms
                // uses one of them. Null condition codes count as 0.
                columnSelection = columnSelection.And((x) => _db.TAB_NotasFormasPagamento.Any(y => y.CodNotas == x.CodNotas && filtros.CodCondicoesPagamentos.Contains(y.CodCondicoesPagamentos ?? 0)));
            }
            else
            {
                // With no condition selected, the blocked conditions of the session user are
                // loaded into a list that the expression below captures.
                List<int> codCondicoesBloqueadas = new Permissao(_db).CondicoesPagamentoBloqueadas(_db.SessionUser.Cod).ToList();
                // A note passes if it has no payment forms, or at least one form whose condition
                // is not blocked, so only notes where every form is blocked are dropped. Example:
                // forms A (blocked) and B (allowed) keep the note. A alone removes it.
                if (codCondicoesBloqueadas.Count > 0)
                {
                    //valida se existem outras formas de pagamento alem da bloqueada na nota
                    columnSelection = columnSelection.And((x) => (_db.TAB_NotasFormasPagamento.Any(y => y.CodNotas == x.CodNotas) == false) ||
                                                                        (_db.TAB_NotasFormasPagamento.Any(y => y.CodNotas == x.CodNotas && codCondicoesBloqueadas.Contains(y.CodCondicoesPagamentos ?? 0) == false)));
                }
            }
            #endregion

            #region responsavel comercial
            //Filtro de representantes
            if (filtros.CodFuncionarios != null && filtros.CodFuncionarios.Count > 0)
            {
                // Explicit employee selection. It replaces the permission-based restriction above,
                // which is skipped when this list has entries.
                columnSelection = columnSelection.And(x => filtros.CodFuncionarios.Contains(x.CodFuncionarios));
            }
            #endregion

            #region gerente
            //==========Filtro de Gerentes 
            if (filtros.CodGerentes != null && filtros.CodGerentes.Count > 0)
            {
                // Keeps movements whose employee is a TAB_Funcionarios row whose CodFuncionarios
                // field holds one of the selected manager codes. A null value there is treated as
                // 0.
                columnSelection = columnSelection.And(x => _db.TAB_Funcionarios.Where(y => filtros.CodGerentes.Contains(y.CodFuncionarios ?? 0)).Any(y => y.Cod == x.CodFuncionarios));
            }
            #endregion

            //Filtro pelo auxiliar
            if (filtros.CodFuncionariosAuxiliar != null && filtros.CodFuncionariosAuxiliar.Count > 0)
            {
                // Keeps rows whose auxiliary employee is in the selected list.
                columnSelection = columnSelection.And(x => filtros.CodFuncionariosAuxiliar.Contains(x.CodFuncionariosAuxiliar));
            }

            #region outros campos inferiores
            if (!string.IsNullOrEmpty(filtros.ObservacoesNF))
            {
                // Substring match on the note observations, not equality.
                columnSelection = columnSelection.And(x => x.ObservacoesNF.Contains(filtros.ObservacoesNF));
            }
            //Filtro da espécie da nota 
            if (!string.IsNullOrEmpty(filtros.Especie))
            {
                // Note species must match exactly when it is given.
                columnSelection = columnSelection.And(x => x.Especie == filtros.Especie);
            }

            //Filtro da série nota 
            if (!string.IsNullOrEmpty(filtros.Serie))
            {
                // Note series must match exactly when it is given.
                columnSelection = columnSelection.And(x => x.Serie == filtros.Serie);
            }
            //Filtro da CFOP 
            if (filtros.CFOP != null && filtros.CFOP.Count > 0)
            {
                // Keeps rows whose CFOP is in the selected list.
                columnSelection = columnSelection.And(x => filtros.CFOP.Contains(x.CFOP));
            }

            //Filtro do numero da NF 
            if (filtros.NumeroNF != null && filtros.NumeroNF.Count > 0)
            {
                // Keeps rows whose note number is in the selected list.
                columnSelection = columnSelection.And(x => filtros.NumeroNF.Contains(x.NumeroNota));
            }

            //Filtro do CST
            if (!string.IsNullOrEmpty(filtros.CST))
            {
                // CST must match exactly when it is given.
                columnSelection = columnSelection.And(x => x.CST == filtros.CST);
            }

            //Filtro do PisCofis
            if (filtros.FiltrarPisCofins)
            {
                // The FiltrarPisCofins flag gates this condition because PisCofins alone cannot
                // tell "not chosen" from a real value.
                columnSelection = columnSelection.And(x => x.PisCofins == filtros.PisCofins);
            }

            //Filtro do tipo nota
            if (filtros.FiltrarTipoNota)
            {
                // The same flag pattern applies: TipoNota is compared only when FiltrarTipoNota is
                // set.
                columnSelection = columnSelection.And(x => x.TipoNota == filtros.TipoNota);
            }

            //Filtro da situação 
            if (!string.IsNullOrEmpty(filtros.Situacao))
            {
                // Situation must match exactly when it is given.
                columnSelection = columnSelection.And(x => x.Situacao == filtros.Situacao);
            }

            //Filtro do TipoPessoa
            if (filtros.FiltrarTipoPessoa)
            {
                // TipoPessoa is compared only when FiltrarTipoPessoa is set.
                columnSelection = columnSelection.And(x => x.TipoPessoa == filtros.TipoPessoa);
            }

            //Filtro da emissão Propria
            if (!string.IsNullOrEmpty(filtros.EmissaoPropria))
            {
                // EmissaoPropria must match exactly when it is not empty.
                columnSelection = columnSelection.And(x => x.EmissaoPropria == filtros.EmissaoPropria);
            }

            #endregion
            //Filtro do checkbox associado
            if (filtros.FiltrarAssociado)
            {
                // Associado is compared only when FiltrarAssociado is set, so the unset default
                // never filters.
                columnSelection = columnSelection.And(x => x.Associado == filtros.Associado);
            }
            if (filtros.CodTerminal > 0)
            {
                // Only a positive terminal code filters.
                columnSelection = columnSelection.And(x => x.CodTerminal == filtros.CodTerminal);
            }

            //Filtro da safra 
            if (filtros.Safra > 0)
            {
                // The item-level harvest wins when it is positive, otherwise the note's harvest is
                // used. Example: SafraItem 0 and SafraNota 7 with filter 7 matches. SafraItem 3
                // with the same note does not.
                columnSelection = columnSelection.And(x => (x.SafraItem > 0 ? x.SafraItem : x.SafraNota) == filtros.Safra);
            }

            //Filtro da transportadora 
            if (filtros.CodTransportadores != null && filtros.CodTransportadores.Count > 0)
            {
                // Keeps rows whose carrier is in the selected list.
                columnSelection = columnSelection.And(x => filtros.CodTransportadores.Contains(x.CodTransportadores));
            }

            #region fornecedor 

            if (filtros.CodFornecedores != null && filtros.CodFornecedores.Count > 0)
            {
                // The product must have at least one TAB_ProdutosFornecedores link whose
                // CodClientes is one of the selected suppliers.
                columnSelection = columnSelection.And(x => _db.TAB_ProdutosFornecedores.Where(pfor => filtros.CodFornecedores.Contains(pfor.CodClientes) && pfor.CodProdutos == x.CodProdutos)
                                                                                       .Select(pfor => pfor.Cod).Any());
            }

            #endregion

            #region data

            //Filtro Natureza de operação
            if (filtros.CodNaturezaOperacao != null && filtros.CodNaturezaOperacao.Count > 0)
            {
                // The explicit nature list applies here. The blocked-natures restriction at the
                // top of the method is added only when this list is empty.
                columnSelection = columnSelection.And(x => filtros.CodNaturezaOperacao.Contains(x.CodNaturezaOperacao));
            }

            //Filtro de tipo de endereço do cliente
            if (filtros.CodClientesEnderecos > 0)
            {
                // Only a positive client address code filters.
                columnSelection = columnSelection.And(x => x.CodClientesEnderecos == filtros.CodClientesEnderecos);
            }

            //Filtro da data inicial 
            if (filtros.DataInicial.HasValue)
            {
                // DataHora chooses the creation timestamp instead of the emission date. Both
                // bounds are inclusive.
                if (filtros.DataHora)
                    columnSelection = columnSelection.And(x => x.DataCriacao >= filtros.DataInicial);
                else
                    columnSelection = columnSelection.And(x => x.DataEmissao >= filtros.DataInicial);
            }

            //Filtro da data final
            if (filtros.DataFinal.HasValue)
            {
                // The upper bound uses the same column choice as the lower bound, so both ends
                // compare the same date.
                if (filtros.DataHora)
                    columnSelection = columnSelection.And(x => x.DataCriacao <= filtros.DataFinal);
                else
                    columnSelection = columnSelection.And(x => x.DataEmissao <= filtros.DataFinal);
            }
            #endregion

            //Filtro por aplicacoes
            if (filtros.CodAplicacao > 0)
            {
                // Takes the Nivel of the selected application and collects every application whose
                // Nivel starts with it. It then gathers the products linked to any of them and
                // keeps rows with one of those products. Example: Nivel "01.02" also takes in
                // "01.02.05".
                columnSelection = columnSelection.And(x => _db.TAB_ProdutosAplicacoes
                                                              .Where(aplic => _db.TAB_Aplicacoes
                                                                                 .Where(ap => ap.Nivel.StartsWith(_db.TAB_Aplicacoes.Where(n => n.Cod == filtros.CodAplicacao).Select(n => n.Nivel).FirstOrDefault()))
                                                                                 .Select(ap => ap.Cod)
                                                                                 .Contains(aplic.CodAplicacoes ?? 0))
                                                              .Select(aplic => aplic.CodProdutos)
                                                              .Contains(x.CodProdutos));
            } 

            #region lote
            //Filtro de pesquisa com Lote 
            if (!string.IsNullOrEmpty(filtros.Lote))
            {
                // The lot filter is an OR group seeded with False. A row matches on the lot stored
                // with the note row, or on a TAB_NotasItensLote entry for the same item with that
                // lot.
                Expression<Func<MV_MovimentacoesItens, bool>> query = PredicateBuilder.False<MV_MovimentacoesItens>();

                //Filtra lote atribuido na nota
                query = query.Or(x => x.Lote == filtros.Lote);

                //Filtra lote atribuido no item
                query = query.Or(x => _db.TAB_NotasItensLote.Where(lote => lote.Lote == filtros.Lote && lote.CodNotasItens == x.CodNotasItens).Select(lote => lote.Cod).Any());
                // The OR group is expanded and then And-ed, just as in the client filter.
                columnSelection = columnSelection.And(query.Expand());
            }
            #endregion

            #region centrocusto

            // Each selected cost centre adds a subquery of TAB_NotasCentrosCusto rows. The
            // subqueries are concatenated into one union, and a note matches if it appears in any
            // of them.
            if (filtros.CentrosCusto != null && filtros.CentrosCusto.Count > 0)
            {
                var queryNotasCC = _db.TAB_NotasCentrosCusto.Select(cc => cc);
                // This empty starting query is only a placeholder; the first loop pass replaces
                // it.
                IQueryable<TAB_NotasCentrosCusto> queryRetorno = Enumerable.Empty<TAB_NotasCentrosCusto>().AsQueryable();
                var count = 0;
                foreach (var centroCusto in filtros.CentrosCusto)
                {
                    // The centre must match. The sub-centre narrows the subquery only when it is
                    // positive, so zero means any sub-centre of that centre.
                    var queryNotasCCLocal = queryNotasCC.Where(x => x.CodCentrosCusto == centroCusto.CodCentrosCusto);
                    if (centroCusto.CodSubCentrosCusto > 0) queryNotasCCLocal = queryNotasCCLocal.Where(x => x.CodSubCentrosCusto == centroCusto.CodSubCentrosCusto);

                    // The first subquery replaces the placeholder instead of being concatenated to
                    // it, so the union is built only from TAB_NotasCentrosCusto queries.
                    if (count > 0)
                        queryRetorno = queryRetorno.Concat(queryNotasCCLocal);
                    else
                        queryRetorno = queryNotasCCLocal;
                    count++;
                }
                queryNotasCC = queryRetorno;
                // Example: selections (3, 0) and (4, 2) keep notes under centre 3 with any
                // sub-centre, or under centre 4 with sub-centre 2.
                columnSelection = columnSelection.And(x => queryNotasCC.Any(cc => cc.CodNotas == x.CodNotas));
            }
            #endregion


            // Callers receive the combined expression. With no filters and no permission
            // restrictions it remains the always-true predicate.
            return columnSelection;
        }
        #endregion
    }
}
