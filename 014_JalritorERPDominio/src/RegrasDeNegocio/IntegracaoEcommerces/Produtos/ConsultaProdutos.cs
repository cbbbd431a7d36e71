/*
 * Builds LINQ queries over MV_Produtos rows that select products for an e-commerce integration. A
 * base query is chosen by stock availability and grid settings, and a LinqKit predicate built from
 * the filters is then applied to it. The constructor loads the e-commerce record and derives the
 * grid flags. Each public loader stores the filters in _filtros and reloads the e-commerce record
 * before building anything, because RetornaQuery, VerificaFiltrosGrades and
 * RetornaPredicateQueryProdutos all read that shared state. CarregarDadosPDVSinc runs the query
 * and returns at most 25 rows, while CarregarDadosQuery returns the ordered query without running
 * it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Linq;
using System.Linq.Expressions;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos
{
    public partial class ConsultaProdutos
    {
        private DataBaseEntities _db;
        private int _codEcommerce;
        private TAB_ECommerce _ecommerce;
        /// <summary>
        /// Null until a public loader assigns it; every query builder below reads it, so they must
        /// only run after that assignment.
        /// </summary>
        private FiltrosProdutosConsultar _filtros;

        /// <summary>
        /// Read once from the general configuration; it decides whether RetornaQuery may pick the
        /// grid-based queries.
        /// </summary>
        private bool _erpControlaGrade;
        private bool _ecommerceSempreEnviaGrade;
        private bool _ecommercePossuiConfiguracaoEnviarGrade;
        /// <summary>
        /// Decides grid sending: the e-commerce's own setting when it has that configuration,
        /// otherwise the same as the ERP grid control.
        /// </summary>
        private bool _enviarGrade;


        public ConsultaProdutos(int codEcommerce, DataBaseEntities db = null)
        {
            _codEcommerce = codEcommerce;
            _db = db ?? new DataBaseEntities();

            // The e-commerce record loaded here feeds the flags below; the public loaders fetch it
            // again so each call sees current data.
            _ecommerce = new PesquisarECommerce(db).Pesquisar(_codEcommerce);

            _erpControlaGrade = _db.ConfGeral.UsarControleGrade.Bool();

            _ecommerceSempreEnviaGrade = _ecommerce.Tipo == TipoECommerce.NuvemShop;

            _ecommercePossuiConfiguracaoEnviarGrade = _ecommerce.Tipo == TipoECommerce.NuvemShop; // = true para os ecommerces que podem habilitar/desabilitar o envio das grades

            // Example: for a NuvemShop store with EnviarGradeProduto off, _enviarGrade is false
            // even when the ERP controls grids.
            if (_ecommercePossuiConfiguracaoEnviarGrade)
                _enviarGrade = _ecommerce.EnviarGradeProduto.Bool();
            else
                _enviarGrade = _erpControlaGrade;
        }

        /// <summary>
        /// Verifica se o produto pode ser integrado dependendo do filtro tipo e da parametrização de enviar grade.
        /// O produto pode ser integrado quando os produtos por grade estão sendo filtrados e a config de integração de grade esteja habilitada
        /// </summary>
        /// <param name="idFiltroTipoProdutos">Nº do ENUM Tipo</param>
        /// <returns></returns>
        public bool PermiteIntegrarGrades(int idFiltroTipoProdutos)
        {
            // Only stores with the grid-sending configuration are restricted: they allow grids
            // just for filter id 2 with grid sending on. Every other store type gets true.
            if (_ecommercePossuiConfiguracaoEnviarGrade)
                return (idFiltroTipoProdutos == 2 && _enviarGrade);

            return true;
        }

        /// <summary>
        /// Carrega produtos que serão integrados para o pdv sinc
        /// </summary>
        /// <param name="filtros"></param>
        /// <returns></returns>
        public List<MV_Produtos> CarregarDadosPDVSinc(FiltrosProdutosConsultar filtros)
        {
            // The e-commerce record is reloaded first, and _filtros is set before the predicate
            // and query are built, because both read it.
            _ecommerce = new PesquisarECommerce(_db).Pesquisar(_codEcommerce);

            _filtros = filtros;

            var predicateFiltros = RetornaPredicateQueryProdutos(false);

            // AsExpandable lets LinqKit expand the composed predicate when it is passed to Where.
            var query = RetornaQuery(_filtros.Operadores, _filtros.ForcarDisponivel).AsExpandable();

            // When an availability operator is set, candidate codes come from a query built
            // without availability or grid lookup. The full query is then applied to batches of
            // those codes.
            if (_filtros.Operadores != default(Entidades.Operadores))
            {
                var lProdutos = new List<MV_Produtos>();

                var produtosPendentes = RetornaProdutosPendentesSemGradeSemDisponivel();

                var lDbControlaGrade = _db.ConfGeral.UsarControleGrade.Bool();

                // The batch size is 25 codes, or 15 when grid control is on. Example: 40 pending
                // codes with grid control give batches at i = 0, 15 and 30, taking 15, 15 and 10
                // codes.
                var indexerAtualizacao = 25;

                if (lDbControlaGrade)
                    indexerAtualizacao = 15;

                for (var i = 0; i < produtosPendentes.Length; i = i + indexerAtualizacao)
                {
                    // Sorting the codes ascending keeps Skip/Take batches disjoint and consistent,
                    // so batches run in code order even though the pending list came ordered by
                    // error.
                    var produtosfiltrar = produtosPendentes.OrderBy(y => y).Skip(i).Take(indexerAtualizacao).ToArray();

                    // Take(25 - lProdutos.Count) keeps the total at or below 25. Example: after a
                    // batch yields 20 rows, the next batch can add at most 5.
                    lProdutos.AddRange(query.Where(x => produtosfiltrar.Contains(x.Cod)).Where(predicateFiltros)
                        .OrderBy(x => x.ErroIntegracao)
                        .ThenBy(x => x.Cod)
                        .Take(25 - lProdutos.Count).ToList());

                    // Stops reading further batches once the 25-row limit is reached.
                    if (lProdutos.Count == 25)
                        return lProdutos;
                }

                return lProdutos;
            }
            else
            {
                // Without an operator, one query returns the first 25 rows ordered by error text
                // and then by code.
                query = query.Where(predicateFiltros).OrderBy(x => x.ErroIntegracao).ThenBy(x => x.Cod).Take(25);

                return query.ToList();
            }
        }



        /// <summary>
        /// Runs DataAnnotations on every property of _filtros. Only the first failing result is
        /// reported: its member names become AttributeValidation entries, and it is thrown as a
        /// RegraDeNegocioException.
        /// </summary>
        private void ValidaFiltros()
        {
            ValidationContext context = new ValidationContext(_filtros, null, null);
            List<ValidationResult> validationResult = new List<ValidationResult>();
            var valido = Validator.TryValidateObject(_filtros, context, validationResult, true);
            if (!valido)
            {
                var listaattributes = new List<AttributeValidation>();
                foreach (var item in validationResult[0].MemberNames)
                {
                    listaattributes.Add(new AttributeValidation("") { Name = item });
                }
                throw new RegraDeNegocioException(validationResult[0].ErrorMessage, listaattributes);
            }
        }

        /// <summary>
        /// The returned query is not executed here. It depends on _db staying usable until the
        /// caller enumerates it, and it is ordered by product code and then grid type.
        /// </summary>
        public IQueryable<MV_Produtos> CarregarDadosQuery(FiltrosProdutosConsultar filtros)
        {
            _filtros = filtros;

            // Validation runs only for ERP origin, and it runs before the e-commerce record is
            // reloaded.
            if (_filtros.Origem == Entidades.Origem.ERP)
                ValidaFiltros();

            _ecommerce = new PesquisarECommerce(_db).Pesquisar(_codEcommerce);

            var predicateFiltros = RetornaPredicateQueryProdutos(false);

            var query = RetornaQuery(_filtros.Operadores, _filtros.ForcarDisponivel);

            return query.AsExpandable().Where(predicateFiltros).OrderBy(x => x.Cod).ThenBy(x => x.CodProdutosGradeTipo);

        }

        /// <summary>
        /// Chooses among four base queries along two axes: with or without availability (an
        /// operator set or availability forced) and with or without grid. When no parent product is
        /// given and the origin is not PDVSinc, the no-grid query is used and grid searches are
        /// applied afterwards as a code filter. Otherwise the grid queries are used when the ERP
        /// controls grids, unless the caller disables that.
        /// </summary>
        private IQueryable<Entidades.MV_Produtos> RetornaQuery(Operadores operadores, bool forcarDisponivel, bool desabilitaPesquisaPorLoteGrade = false)
        {
            IQueryable<Entidades.MV_Produtos> query;
            if (_filtros.CodProdutosPai == 0 && _filtros.Origem != Origem.PDVSinc)
            {
                if (operadores > 0 || forcarDisponivel)
                    query = RetornaQuerySemGradeComDisponivel();
                else
                    query = RetornaQuerySemGradeSemDisponivel();

                query = VerificaFiltrosGrades(query, operadores, forcarDisponivel, desabilitaPesquisaPorLoteGrade);
            }
            else
            {
                // Example: PDVSinc origin with grid control, no operator and no forced
                // availability leads to RetornaQueryComGradeSemDisponivel.
                if (operadores > 0 || forcarDisponivel)
                {
                    if (_erpControlaGrade && !desabilitaPesquisaPorLoteGrade)
                        query = RetornaQueryComGradeComDisponivel();
                    else
                        query = RetornaQuerySemGradeComDisponivel();
                }
                else
                {
                    if (_erpControlaGrade && !desabilitaPesquisaPorLoteGrade)
                        query = RetornaQueryComGradeSemDisponivel();
                    else
                        query = RetornaQuerySemGradeSemDisponivel();
                }
            }

            return query;
        }
        /// <summary>
        /// Acts only when an integration code or grid text is given and grid lookup applies. It
        /// then runs a grid query at once (ToList) to collect the distinct matching product codes
        /// and restricts the non-grid query to those codes. In every other case the query is
        /// returned unchanged.
        /// </summary>
        private IQueryable<MV_Produtos> VerificaFiltrosGrades(IQueryable<MV_Produtos> query, Operadores operadores, bool forcarDisponivel, bool desabilitaPesquisaPorLoteGrade)
        {
            if (!string.IsNullOrWhiteSpace(_filtros.CodigoIntegracao) || !string.IsNullOrWhiteSpace(_filtros.PesquisaLoteGrade)) //Apenas pesquisa por grade
            {
                IQueryable<MV_Produtos> queryProd;
                bool aplicouFiltro = false;
                if (_erpControlaGrade && !desabilitaPesquisaPorLoteGrade)
                {
                    Expression<Func<MV_Produtos, bool>> predicate = PredicateBuilder.True<MV_Produtos>();
                    Expression<Func<MV_Produtos, bool>> predicateGrade = PredicateBuilder.True<MV_Produtos>();
                    if (operadores > 0 || forcarDisponivel)
                        queryProd = RetornaQueryComGradeComDisponivel();
                    else
                        queryProd = RetornaQueryComGradeSemDisponivel();

                    if (!string.IsNullOrWhiteSpace(_filtros.CodigoIntegracao))
                    {
                        aplicouFiltro = true;
                        // Matches the integration code as a substring of either the variant code
                        // or the product code.
                        predicateGrade = predicateGrade.And(x => x.CodigoVarianteIntegracao.Contains(_filtros.CodigoIntegracao) || x.CodigoProdutoIntegracao.Contains(_filtros.CodigoIntegracao));
                    }

                    if (!string.IsNullOrWhiteSpace(_filtros.PesquisaLoteGrade))
                    {
                        aplicouFiltro = true;
                        predicateGrade = predicateGrade.And(x => x.Grade.Contains(_filtros.PesquisaLoteGrade));
                    }

                    if (aplicouFiltro)
                    {
                        List<int> queryCodigosFiltrar = queryProd.AsExpandable().Where(predicateGrade).Select(y => y.Cod).Distinct().ToList();

                        predicate = predicate.And(x => queryCodigosFiltrar.Contains(x.Cod));

                        query = query.AsExpandable().Where(predicate);
                    }
                }
            }

            return query;
        }

        private IQueryable<MV_Produtos> RetornaQueryComGradeComDisponivel()
        {
            if (_ecommercePossuiConfiguracaoEnviarGrade && _filtros.TipoProdutos == Tipo.Todos)
            {
                var queryIntegrados = RetornaQueryComGradeComDisponivel(Tipo.Integrados);

                if (_filtros.Origem == Origem.PDVSinc ||
                    (_filtros.Origem == Origem.ERP && PermiteIntegrarGrades(EnumHelper.RetornaIdDoEnumerado(Tipo.NaoIntegrados))))
                    return Queryable.Concat(queryIntegrados, RetornaQueryComGradeComDisponivel(Tipo.NaoIntegrados));
                else
                    return queryIntegrados;
            }
            else
                return RetornaQueryComGradeComDisponivel(_filtros.TipoProdutos);
        }

        private IQueryable<MV_Produtos> RetornaQueryComGradeSemDisponivel()
        {
            // Same split as the method above, except that PDVSinc origin also enters it whatever
            // TipoProdutos is.
            if (_ecommercePossuiConfiguracaoEnviarGrade && (_filtros.TipoProdutos == Tipo.Todos || _filtros.Origem == Origem.PDVSinc))
            {
                var queryIntegrados = RetornaQueryComGradeSemDisponivel(Tipo.Integrados);

                if (_filtros.Origem == Origem.PDVSinc ||
                    (_filtros.Origem == Origem.ERP && PermiteIntegrarGrades(EnumHelper.RetornaIdDoEnumerado(Tipo.NaoIntegrados))))
                    return Queryable.Concat(queryIntegrados, RetornaQueryComGradeSemDisponivel(Tipo.NaoIntegrados));
                else
                    return queryIntegrados;
            }
            else
                return RetornaQueryComGradeSemDisponivel(_filtros.TipoProdutos);
        }

        /// <summary>
        /// ANDs each optional filter onto a true predicate. Zero codes, empty strings and Situacao
        /// values other than Ativos or Inativos add nothing. CodProdutosGrupos is read through
        /// Count, so it must not be null.
        /// </summary>
        private IQueryable<Entidades.MV_Produtos> AdicionaFiltrosProdutosQuerySemGrade(IQueryable<Entidades.MV_Produtos> query)
        {

            Expression<Func<Entidades.MV_Produtos, bool>> predicate = PredicateBuilder.True<Entidades.MV_Produtos>();

            if (_filtros.CodProdutosPai > 0)
                predicate = predicate.And(x => x.Cod == _filtros.CodProdutosPai); //Quando o produto for variação de grade

            switch (_filtros.Situacao)
            {
                case Entidades.Situacao.Ativos:
                    predicate = predicate.And(x => x.Ativo == true);
                    break;
                case Entidades.Situacao.Inativos:
                    predicate = predicate.And(x => x.Ativo == false);
                    break;
            }

            // The search text matches the product code exactly as text, or appears as a substring
            // in any of the descriptive fields.
            if (!String.IsNullOrEmpty(_filtros.Pesquisa))
                predicate = predicate.And(x => x.Cod.ToString() == _filtros.Pesquisa || x.DescricaoEcommerce.Contains(_filtros.Pesquisa) || x.Referencia.Contains(_filtros.Pesquisa) || x.Produto.Contains(_filtros.Pesquisa) || x.Texto.Contains(_filtros.Pesquisa) || x.DescricaoReduzida.Contains(_filtros.Pesquisa) || x.Observacoes.Contains(_filtros.Pesquisa) || x.GrupoSimilaridade.Contains(_filtros.Pesquisa));

            if (_filtros.CodProdutos > 0)
                predicate = predicate.And(x => x.Cod == _filtros.CodProdutos);

            if (!String.IsNullOrEmpty(_filtros.Referencia))
                predicate = predicate.And(x => x.Referencia.Contains(_filtros.Referencia));

            if (_filtros.ProdutoComImagem)
            {
                var dbProdutosImagens = _db.TAB_ProdutosImagens.AsNoTracking();
                // The image filter is a correlated Any over the images table, so it stays part of
                // the same database query.
                predicate = predicate.And(x => dbProdutosImagens.Any(prodImg => prodImg.CodProdutos == (int?)x.Cod));
            }

            if (_filtros.CodCategorias > 0)
                predicate = predicate.And(x => x.CodCategorias == _filtros.CodCategorias);

            if (_filtros.CodProdutosGrupos.Count > 0)
                predicate = predicate.And(x => _filtros.CodProdutosGrupos.Contains(x.CodProdutosGrupos));

            if (_filtros.CodProdutosMarcas > 0)
                predicate = predicate.And(x => x.CodProdutosMarcas == _filtros.CodProdutosMarcas);

            return query.AsExpandable().Where(predicate);
        }

        /// <summary>
        /// Builds the filter predicate shared by the loaders. Passing true skips the availability
        /// operator; the pending-code lookup does this.
        /// </summary>
        private Expression<Func<Entidades.MV_Produtos, bool>> RetornaPredicateQueryProdutos(bool desabilitaFiltroDisponivel)
        {
            Expression<Func<Entidades.MV_Produtos, bool>> predicate = PredicateBuilder.True<Entidades.MV_Produtos>();

            // Grid text and integration code are matched here only for PDVSinc or a given parent
            // product, because VerificaFiltrosGrades handles them in the other cases.
            if ((_filtros.Origem == Origem.PDVSinc || _filtros.CodProdutosPai > 0) && !string.IsNullOrWhiteSpace(_filtros.PesquisaLoteGrade)) //Pesquisar por grade
                predicate = predicate.And(x => x.Grade.Contains(_filtros.PesquisaLoteGrade));

            if ((_filtros.Origem == Origem.PDVSinc || _filtros.CodProdutosPai > 0) && !string.IsNullOrWhiteSpace(_filtros.CodigoIntegracao))
                predicate = predicate.And(x => x.CodigoProdutoIntegracao.Contains(_filtros.CodigoIntegracao) || x.CodigoVarianteIntegracao.Contains(_filtros.CodigoIntegracao));

            if (!desabilitaFiltroDisponivel)
            {
                //Disponivel
                switch (_filtros.Operadores)
                {
                    case Operadores.MaiorQueZero:
                        // The greater-than-zero operator also keeps rows already integrated,
                        // whatever their stock.
                        predicate = predicate.And(x => (x.Integrado == true) || (x.Disponivel > 0));
                        break;
                    case Operadores.MenorQueZero:
                        if (_filtros.Origem == Origem.PDVSinc || _filtros.CodProdutosPai == 0)
                            predicate = predicate.And(x => x.Disponivel < 0);
                        break;
                    case Operadores.IgualAZero:
                        if (_filtros.Origem == Origem.PDVSinc || _filtros.CodProdutosPai == 0)
                            predicate = predicate.And(x => x.Disponivel == 0);
                        break;
                }
            }

            if (_filtros.ApenasIntegrados || _filtros.EnviarApenasProdutosGradesAssociados)
                predicate = predicate.And(x => x.Integrado == true);

            // For PDVSinc origin, TipoProdutos is not applied; only MontarFiltrosOrigem adds
            // origin-specific conditions.
            if (_filtros.Origem == Origem.PDVSinc)
            {
                predicate = MontarFiltrosOrigem(_filtros, predicate);
            }
            else
            {
                if (_filtros.TipoProdutos == Tipo.Integrados)
                {
                    predicate = predicate.And(x => x.Integrado == true);
                    predicate = MontarFiltrosOrigem(_filtros, predicate);
                }
                else if (_filtros.TipoProdutos == Tipo.NaoIntegrados)
                {
                    if (_filtros.Origem == Origem.PDVSinc)
                    {
                        //Todos os produtos e grades que não estão integrados
                        predicate = predicate.And(x => x.Integrado == false);
                    }
                    else
                    {
                        // Both tables are taken as IQueryables from _db, so the nested Any checks
                        // below are translated into the same database query.
                        var dbProdutosGradeTipo = _db.TAB_ProdutosGradeTipo.AsNoTracking();
                        var dbProdutosECommerceVariantes = _db.TAB_ProdutosECommerceVariantes.AsNoTracking();

                        // The grid branch applies only when listing top-level products (no parent)
                        // whose ControlarGrade equals 1. The variant lookup is matched against the
                        // row's own CodProdutosECommerce.
                        predicate = predicate.And(x => x.Integrado == false || (_filtros.CodProdutosPai == 0 && x.ControlarGrade == 1 && dbProdutosGradeTipo.Any(gradeTipo => gradeTipo.CodProdutosGrade == (int?)x.CodProdutosGrade && !dbProdutosECommerceVariantes.Any(var => var.CodProdutosGradeTipo == (int?)gradeTipo.Cod && var.CodProdutosECommerce == x.CodProdutosECommerce))));
                        //Busca todos os produtos não integrados e grades que estão não estão associadas a uma variante.
                    }
                }
            }

            if (_filtros.SomenteComErros)
            {
                // Keeps only rows whose integration error text is neither null nor empty.
                predicate = predicate.And(x => !String.IsNullOrEmpty(x.ErroIntegracao));
            }

            return predicate;
        }

        public bool ProdutoComMultiplasAssociacoes(int codProdutos, int codEcomerce)
        {
            // Counts association rows for the product and e-commerce code that belong to a
            // MercadoLivre store. The result is true for two or more, so for any other store type
            // it is false.
            return (_db.TAB_ProdutosECommerce.AsNoTracking().Where(x => x.CodProdutos == codProdutos && x.CodECommerce == codEcomerce && x.TAB_ECommerce.Tipo == TipoECommerce.MercadoLivre).Count()) > 1;
        }

        private int[] RetornaProdutosPendentesSemGradeSemDisponivel()
        {
            // Uses the default operator, no forced availability and grid lookup disabled. The
            // predicate also skips the availability filter, so the codes reflect every other
            // filter and can then be checked in batches against the full query.
            var query = RetornaQuery(default(Operadores), false, true);
            return query.Where(RetornaPredicateQueryProdutos(true)).OrderBy(x => x.ErroIntegracao).ThenBy(x => x.Cod).Select(x => x.Cod).ToArray();
        }
    }
}
