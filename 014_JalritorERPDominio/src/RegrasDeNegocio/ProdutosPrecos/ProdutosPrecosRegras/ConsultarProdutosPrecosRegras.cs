/*
 * Loads price-update rules with their display data and optionally narrows them by filter criteria.
 * Each rule is joined to the description of the price type it updates, and each rule gets lists of
 * its linked categories, companies, brands, products, product groups, price types and similarity
 * groups. Filters come from an optional Filtros object. Each supplied criterion is turned into a
 * LinqKit predicate, and the predicates are joined with AND. The composed query runs only when
 * ToList is called, so no data is read before the filters are attached.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras
{
    /// <summary>
    /// Read-only query service over the price-rule tables; it holds one DataBaseEntities instance
    /// and reuses it for every call to Consultar.
    /// </summary>
    public class ConsultarProdutosPrecosRegras
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A caller can pass its own DataBaseEntities so that this query shares that instance; with
        /// no argument, the class creates its own.
        /// </summary>
        public ConsultarProdutosPrecosRegras(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new Repositorio.DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Returns a new list on every call. With filtros null, every rule that joins to its target
        /// price type is returned.
        /// </summary>
        public List<MV_ProdutosPrecosRegras> Consultar(Filtros filtros = null)
        {
            // Only RegraDeNegocioException is caught; any other exception from building or running
            // the query reaches the caller unchanged.
            try
            {
                // Inner join, so a rule whose CodProdutosPrecosTiposAtualizar has no matching
                // TAB_ProdutosPrecosTipos row is left out of every result. The query is only
                // composed here and stays deferred.
                var consulta = from pr in _db.TAB_ProdutosPrecosRegras
                               join t in _db.TAB_ProdutosPrecosTipos on pr.CodProdutosPrecosTiposAtualizar equals t.Cod
                               select new MV_ProdutosPrecosRegras
                               {
                                   // Two fields are renamed on projection:
                                   // pr.CodProdutosPrecosTipos becomes
                                   // CodProdutosPrecosTiposOrigem, and pr.ValorBaseOrigem becomes
                                   // TipoValorBaseOrigem. Each child list is a correlated subquery
                                   // keyed on pr.Cod, joined to its lookup table for the
                                   // Descricao. Similarity groups are the exception, since they
                                   // are read from their own table without a join.
                                   Cod = pr.Cod,
                                   AtualizarPrecoComBaseComponentesProduto = pr.AtualizarPrecoComBaseComponentesProduto,
                                   CodTiposEstoque = pr.CodTiposEstoque,
                                   CodProdutosPrecosTiposOrigem = pr.CodProdutosPrecosTipos,
                                   CodProdutosPrecosTiposAtualizar = pr.CodProdutosPrecosTiposAtualizar,
                                   DescricaoProdutosPrecosTiposAtualizar = t.Descricao,
                                   PercentualComissao = pr.PercentualComissao,
                                   PercentualDespesasAdministrativas = pr.PercentualDespesasAdministrativas,
                                   PercentualFrete = pr.PercentualFrete,
                                   PercentualICMS = pr.PercentualICMS,
                                   PercentualMargem = pr.PercentualMargem,
                                   PercentualPisCofins = pr.PercentualPisCofins,
                                   TipoValorBaseOrigem = pr.ValorBaseOrigem,
                                   ProdutosPrecosRegrasCategorias = _db.TAB_ProdutosPrecosRegrasCategorias.Join(_db.TAB_Categorias,
                       pprc => pprc.CodCategorias,
                       cat => cat.Cod,
                       (pprc, cat) => new { pprc, cat }
                       ).Where(pprc => pprc.pprc.CodProdutosPrecoRegras == pr.Cod)
                       .Select(pprc => new MV_ProdutosPrecosRegrasCategorias
                       {
                           Cod = pprc.pprc.Cod,
                           CodCategoria = pprc.cat.Cod,
                           Descricao = pprc.cat.Descricao
                       }
                       ).ToList(),
                                   ProdutosPrecosRegrasEmpresas = _db.TAB_ProdutosPrecosRegrasEmpresas.Join(_db.TAB_Empresas,
                                   ppre => ppre.CodEmpresas,
                                   emp => emp.Cod,
                                   (ppre, emp) => new { ppre, emp }
                                   ).Where(ppre => ppre.ppre.CodProdutosPrecoRegras == pr.Cod)
                                   .Select(ppre => new MV_ProdutosPrecosRegrasEmpresas
                                   {
                                       Cod = ppre.ppre.Cod,
                                       CodEmpresas = ppre.emp.Cod,
                                       Descricao = ppre.emp.Descricao
                                   }
                                   ).ToList(),
                                   ProdutosPrecosRegrasMarcas = _db.TAB_ProdutosPrecosRegrasProdutosMarcas.Join(_db.TAB_ProdutosMarcas,
                                   pprpm => pprpm.CodProdutosMarcas,
                                   mar => mar.Cod,
                                   (pprpm, mar) => new { pprpm, mar }
                                   ).Where(pprpm => pprpm.pprpm.CodProdutosPrecoRegras == pr.Cod)
                                   .Select(pprpm => new MV_ProdutosPrecosRegrasMarcas
                                   {
                                       Cod = pprpm.pprpm.Cod,
                                       CodMarcas = pprpm.mar.Cod,
                                       Descricao = pprpm.mar.Descricao
                                   }
                                   ).ToList(),
                                   ProdutosPrecosRegrasProdutos = _db.TAB_ProdutosPrecosRegrasProdutos.Join(_db.TAB_Produtos,
                                   pprp => pprp.CodProdutos,
                                   pro => pro.Cod,
                                   (pprp, pro) => new { pprp, pro }
                                   ).Where(pprp => pprp.pprp.CodProdutosPrecoRegras == pr.Cod)
                                   .Select(pprp => new MV_ProdutosPrecosRegrasProdutos
                                   {
                                       Cod = pprp.pprp.Cod,
                                       CodProdutos = pprp.pro.Cod,
                                       Descricao = pprp.pro.Descricao
                                   }
                                   ).ToList(),
                                   ProdutosPrecosRegrasGrupos = _db.TAB_ProdutosPrecosRegrasProdutosGrupos.Join(_db.TAB_ProdutosGrupos,
                                   pprg => pprg.CodProdutosGrupos,
                                   pg => pg.Cod,
                                   (pprg, pg) => new { pprg, pg }
                                   ).Where(pprg => pprg.pprg.CodProdutosPrecoRegras == pr.Cod)
                                   .Select(pprg => new MV_ProdutosPrecosRegrasGrupos
                                   {
                                       Cod = pprg.pprg.Cod,
                                       CodGrupos = pprg.pg.Cod,
                                       Descricao = pprg.pg.Descricao
                                   }
                                   ).ToList(),
                                   ProdutosPrecosRegrasPrecosTipos = _db.TAB_ProdutosPrecosRegrasProdutosPrecosTipos.Join(_db.TAB_ProdutosPrecosTipos,
                                   pprpc => pprpc.CodProdutosPrecosTipos,
                                   prt => prt.Cod,
                                   (pprpc, prt) => new { pprpc, prt }
                                   ).Where(pprpc => pprpc.pprpc.CodProdutosPrecoRegras == pr.Cod)
                                   .Select(pprpc => new MV_ProdutosPrecosRegrasPrecosTipos
                                   {
                                       Cod = pprpc.pprpc.Cod,
                                       CodPrecosTipos = pprpc.prt.Cod,
                                       Descricao = pprpc.prt.Descricao
                                   }
                                   ).ToList(),
                                   ProdutosPrecosRegrasGrupoSimilaridade = _db.TAB_ProdutosPrecosRegrasGrupoSimilaridade.Where(pprgs => pprgs.CodProdutosPrecoRegras == pr.Cod).Select(pprgs => new MV_ProdutosPrecosRegrasGrupoSimilaridade
                                   {
                                       Cod = pprgs.Cod,
                                       GrupoSimilaridade = pprgs.GrupoSimilaridade,
                                       CodProdutosPrecoRegras = pprgs.CodProdutosPrecoRegras
                                   }).ToList()
                               };

                // Filters work on the projected MV_ProdutosPrecosRegras shape, so the link
                // criteria test the child lists built above rather than the raw link tables.
                if (filtros != null)
                {
                    // Starts from an always-true predicate so that each criterion can be AND-ed
                    // onto it. If filtros is non-null but every criterion is empty, the predicate
                    // stays true and all rules come back.
                    var filtrosWhere = PredicateBuilder.True<MV_ProdutosPrecosRegras>();

                    // Cod is matched exactly, so at most the single rule with that code survives
                    // this criterion.
                    if (filtros.Cod.HasValue)
                        filtrosWhere = filtrosWhere.And(x => x.Cod == filtros.Cod.Value);

                    // A null or empty list adds no condition. Within one list the match is OR, so
                    // the rule qualifies if any linked category code is in the list.
                    if (filtros.CodCategorias != null && filtros.CodCategorias.Any())
                        filtrosWhere = filtrosWhere.And(x => x.ProdutosPrecosRegrasCategorias.Any(c => filtros.CodCategorias.Contains(c.CodCategoria)));

                    // Combined with the other criteria by AND. For example, CodCategorias {3, 5}
                    // plus CodEmpresas {1} keeps only rules linked to category 3 or 5 and also to
                    // company 1.
                    if (filtros.CodEmpresas != null && filtros.CodEmpresas.Any())
                        filtrosWhere = filtrosWhere.And(x => x.ProdutosPrecosRegrasEmpresas.Any(emp => filtros.CodEmpresas.Contains(emp.CodEmpresas)));

                    // Compares the stored GrupoSimilaridade values directly, because similarity
                    // groups have no lookup table in the projection.
                    if (filtros.GrupoSimilaridade != null && filtros.GrupoSimilaridade.Any())
                        filtrosWhere = filtrosWhere.And(x => x.ProdutosPrecosRegrasGrupoSimilaridade.Any(gs => filtros.GrupoSimilaridade.Contains(gs.GrupoSimilaridade)));

                    // Matches on product codes taken from the joined TAB_Produtos row, so a link
                    // row whose product is missing cannot satisfy this criterion.
                    if (filtros.CodProdutos != null && filtros.CodProdutos.Any())
                        filtrosWhere = filtrosWhere.And(x => x.ProdutosPrecosRegrasProdutos.Any(prod => filtros.CodProdutos.Contains(prod.CodProdutos)));

                    // Same any-of-list rule, applied to the product group codes in
                    // ProdutosPrecosRegrasGrupos.
                    if (filtros.CodProdutosGrupos != null && filtros.CodProdutosGrupos.Any())
                        filtrosWhere = filtrosWhere.And(x => x.ProdutosPrecosRegrasGrupos.Any(grupo => filtros.CodProdutosGrupos.Contains(grupo.CodGrupos)));

                    // Same any-of-list rule, applied to the brand codes in
                    // ProdutosPrecosRegrasMarcas.
                    if (filtros.CodMarcas != null && filtros.CodMarcas.Any())
                        filtrosWhere = filtrosWhere.And(x => x.ProdutosPrecosRegrasMarcas.Any(marca => filtros.CodMarcas.Contains(marca.CodMarcas)));

                    // Matches the rule's linked price types (ProdutosPrecosRegrasPrecosTipos), not
                    // CodProdutosPrecosTiposAtualizar. A rule whose target type is in the list but
                    // which has no link row for it does not match.
                    if (filtros.CodProdutosPrecosTipos != null && filtros.CodProdutosPrecosTipos.Any())
                        filtrosWhere = filtrosWhere.And(x => x.ProdutosPrecosRegrasPrecosTipos.Any(tipo => filtros.CodProdutosPrecosTipos.Contains(tipo.CodPrecosTipos)));

                    // AsExpandable lets LinqKit expand the predicate composed with And into a
                    // single expression before it reaches the query provider. The lambdas capture
                    // filtros, and its values are read here, when ToList runs.
                    return consulta.AsExpandable().Where(filtrosWhere).ToList();
                }
                else
                    return consulta.ToList();
            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows with the same message and keeps the caught exception as the inner
                // exception, so callers still receive a RegraDeNegocioException.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
