/*
 * Inserts or updates a price rule and replaces all of its associations (companies, price types,
 * groups, products, brands, categories, similarity groups) within one Entity Framework context.
 * Gravar fills the rule entity, validates it, then on update queues removal of every old
 * association through ExcluirAssociacoes. It then builds each new association with its own saver
 * class, all sharing the same context. Nothing reaches the database until SaveChanges, which
 * Gravar calls only when persisteEntidade is true. Otherwise the caller owns the pending changes
 * in the shared context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras
{
    public class GravarProdutosPrecosRegras
    {
        /// <summary>
        /// Every sub-saver built in Gravar gets this same context, so all their additions and
        /// removals are committed by a single SaveChanges.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// With no context given, the instance creates its own, and its changes can only be
        /// committed through this class.
        /// </summary>
        public GravarProdutosPrecosRegras(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Cod &gt; 0 selects update, and anything else inserts. For example, Cod 0 creates a new
        /// rule, while Cod 5 loads rule 5 or throws if it does not exist. The return is the tracked
        /// entity, whose key is set only after SaveChanges has run.
        /// </summary>
        public TAB_ProdutosPrecosRegras Gravar(MV_ProdutosPrecosRegras produtosPrecosRegras, bool persisteEntidade)
        {
            try
            {
                var produtosPrecosRegrasEntidade = new TAB_ProdutosPrecosRegras();
                var tipoDeValidacao = TipoDeValidacao.Insert;

                if (produtosPrecosRegras.Cod > 0)
                {
                    // Find returns the instance the context already tracks, so the field
                    // assignments below change it in place.
                    produtosPrecosRegrasEntidade = _db.TAB_ProdutosPrecosRegras.Find(produtosPrecosRegras.Cod);

                    if (produtosPrecosRegrasEntidade == null)
                        throw new RegraDeNegocioException("Regra não encontrada, não foi possível realizar a atualização.");

                    // Queues deletion of the rule's category links in the context. The database is
                    // untouched until SaveChanges.
                    var tabCategorias = _db.TAB_ProdutosPrecosRegrasCategorias.Where(c => c.CodProdutosPrecoRegras == produtosPrecosRegras.Cod).ToList();
                    foreach (var categoria in tabCategorias)
                    {
                        _db.TAB_ProdutosPrecosRegrasCategorias.Remove(categoria);
                    }
                    tipoDeValidacao = TipoDeValidacao.Update;
                }
                           
                produtosPrecosRegrasEntidade.CodProdutosPrecosTipos = produtosPrecosRegras.CodProdutosPrecosTiposOrigem;
                produtosPrecosRegrasEntidade.CodProdutosPrecosTiposAtualizar = produtosPrecosRegras.CodProdutosPrecosTiposAtualizar;
                produtosPrecosRegrasEntidade.CodTiposEstoque = produtosPrecosRegras.CodTiposEstoque;
               
                produtosPrecosRegrasEntidade.ValorBaseOrigem = produtosPrecosRegras.TipoValorBaseOrigem;
                produtosPrecosRegrasEntidade.AtualizarPrecoComBaseComponentesProduto = produtosPrecosRegras.AtualizarPrecoComBaseComponentesProduto;
                produtosPrecosRegrasEntidade.PercentualComissao = produtosPrecosRegras.PercentualComissao;
                produtosPrecosRegrasEntidade.PercentualDespesasAdministrativas = produtosPrecosRegras.PercentualDespesasAdministrativas;
                produtosPrecosRegrasEntidade.PercentualFrete = produtosPrecosRegras.PercentualFrete;
                produtosPrecosRegrasEntidade.PercentualICMS = produtosPrecosRegras.PercentualICMS;
                produtosPrecosRegrasEntidade.PercentualMargem = produtosPrecosRegras.PercentualMargem;
                produtosPrecosRegrasEntidade.PercentualPisCofins = produtosPrecosRegras.PercentualPisCofins;

                // Validation runs before the entity is added or marked Modified. On update, the
                // category removals above are already queued in the shared context when it runs.
                produtosPrecosRegrasEntidade.Validar(tipoDeValidacao, _db);

                // Setting the state to Modified makes Entity Framework write every scalar column
                // of the rule, not just the changed ones.
                if (produtosPrecosRegras.Cod > 0)
                    _db.Entry(produtosPrecosRegrasEntidade).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_ProdutosPrecosRegras.Add(produtosPrecosRegrasEntidade);

                // Old associations are removed first, so the new lists replace them instead of
                // adding to them. ExcluirAssociacoes does not save here, so the removals, the
                // rule's fields and the new associations are committed in one SaveChanges.
                if (produtosPrecosRegras.Cod > 0)
                    ExcluirAssociacoes(produtosPrecosRegras.Cod, false);

                // A null or empty list adds nothing. On update, the old rows of that kind were
                // already removed, so a null list leaves the rule with no associations of that
                // kind.
                if (produtosPrecosRegras.ProdutosPrecosRegrasEmpresas != null && produtosPrecosRegras.ProdutosPrecosRegrasEmpresas.Any())
                {
                    foreach (var produtoPrecoRegraEmpresa in produtosPrecosRegras.ProdutosPrecosRegrasEmpresas)
                    {
                        // The link goes through the navigation property, not a key, so for a new
                        // rule Entity Framework fills in the foreign key when it saves.
                        produtoPrecoRegraEmpresa.TAB_ProdutosPrecosRegras = produtosPrecosRegrasEntidade;
                        // false is passed as the persist flag, and the returned entity is added to
                        // the set here instead.
                        var empresaEntidade = new GravarProdutosPrecosRegrasEmpresas(_db).Gravar(produtoPrecoRegraEmpresa, false);
                        _db.TAB_ProdutosPrecosRegrasEmpresas.Add(empresaEntidade);
                    }
                }

                if (produtosPrecosRegras.ProdutosPrecosRegrasPrecosTipos != null && produtosPrecosRegras.ProdutosPrecosRegrasPrecosTipos.Any())
                {
                    foreach (var produtoPrecoRegraEmpresa in produtosPrecosRegras.ProdutosPrecosRegrasPrecosTipos)
                    {
                        produtoPrecoRegraEmpresa.TAB_ProdutosPrecosRegras = produtosPrecosRegrasEntidade;
                        var tabelaPrecoEntidade = new GravarProdutosPrecosRegrasPrecosTipos(_db).Gravar(produtoPrecoRegraEmpresa, false);
                        _db.TAB_ProdutosPrecosRegrasProdutosPrecosTipos.Add(tabelaPrecoEntidade);
                    }
                }

                if (produtosPrecosRegras.ProdutosPrecosRegrasGrupos != null && produtosPrecosRegras.ProdutosPrecosRegrasGrupos.Any())
                {
                    foreach (var produtoPrecoRegraGrupo in produtosPrecosRegras.ProdutosPrecosRegrasGrupos)
                    {
                        produtoPrecoRegraGrupo.TAB_ProdutosPrecosRegras = produtosPrecosRegrasEntidade;
                        var grupoEntidade = new GravarProdutosPrecosRegrasGrupos(_db).Gravar(produtoPrecoRegraGrupo, false);
                        _db.TAB_ProdutosPrecosRegrasProdutosGrupos.Add(grupoEntidade);
                    }
                }

                if (produtosPrecosRegras.ProdutosPrecosRegrasProdutos != null && produtosPrecosRegras.ProdutosPrecosRegrasProdutos.Any())
                {
                    foreach (var produtoRegraProduto in produtosPrecosRegras.ProdutosPrecosRegrasProdutos)
                    {
                        produtoRegraProduto.TAB_ProdutosPrecosRegras = produtosPrecosRegrasEntidade;
                        var produtoRegraEntidade = new GravarProdutosPrecosRegrasProdutos(_db).Gravar(produtoRegraProduto, false);
                        _db.TAB_ProdutosPrecosRegrasProdutos.Add(produtoRegraEntidade);
                    }
                }

                if (produtosPrecosRegras.ProdutosPrecosRegrasMarcas != null && produtosPrecosRegras.ProdutosPrecosRegrasMarcas.Any())
                {
                    foreach (var produtoRegraMarca in produtosPrecosRegras.ProdutosPrecosRegrasMarcas)
                    {
                        produtoRegraMarca.TAB_ProdutosPrecosRegras = produtosPrecosRegrasEntidade;
                        var marcaEntidade = new GravarProdutosPrecosRegrasMarcas(_db).Gravar(produtoRegraMarca, false);
                        _db.TAB_ProdutosPrecosRegrasProdutosMarcas.Add(marcaEntidade);
                    }
                }

                // Category links removed earlier in this call do not conflict with these
                // additions, because all of it is committed together.
                if (produtosPrecosRegras.ProdutosPrecosRegrasCategorias != null && produtosPrecosRegras.ProdutosPrecosRegrasCategorias.Any())
                {
                    foreach (var produtoPrecoRegraCategoria in produtosPrecosRegras.ProdutosPrecosRegrasCategorias)
                    {
                        produtoPrecoRegraCategoria.TAB_ProdutosPrecosRegras = produtosPrecosRegrasEntidade;
                        var categoriaEntidade = new GravarProdutosPrecosRegrasCategorias(_db).Gravar(produtoPrecoRegraCategoria, false);
                        _db.TAB_ProdutosPrecosRegrasCategorias.Add(categoriaEntidade);
                    }
                }
                
                if (produtosPrecosRegras.ProdutosPrecosRegrasGrupoSimilaridade != null && produtosPrecosRegras.ProdutosPrecosRegrasGrupoSimilaridade.Any())
                {
                    foreach (var produtoPrecoRegraGrupoSimilaridade in produtosPrecosRegras.ProdutosPrecosRegrasGrupoSimilaridade)
                    {
                        produtoPrecoRegraGrupoSimilaridade.TAB_ProdutosPrecosRegras = produtosPrecosRegrasEntidade;
                        var categoriaEntidade = new GravarProdutosPrecosRegrasGrupoSimilaridade(_db).Gravar(produtoPrecoRegraGrupoSimilaridade, false);
                        _db.TAB_ProdutosPrecosRegrasGrupoSimilaridade.Add(categoriaEntidade);
                    }
                }

                // When false, the rule and all association changes stay pending in _db, and the
                // caller must call SaveChanges on the same context.
                if (persisteEntidade)
                    _db.SaveChanges();

                return produtosPrecosRegrasEntidade;

            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows a business error with the same message, keeping the original as the
                // inner exception. Exceptions of other types pass through unwrapped.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Queues removal of all seven association kinds for rule cod, but not of the rule itself.
        /// A cod with no rows removes nothing, and each query reads the database even when
        /// persisteEntidade is false.
        /// </summary>
        public void ExcluirAssociacoes(int cod, bool persisteEntidade)
        {
            var tabCategorias = _db.TAB_ProdutosPrecosRegrasCategorias.Where(x => x.CodProdutosPrecoRegras == cod).ToList();
            _db.TAB_ProdutosPrecosRegrasCategorias.RemoveRange(tabCategorias);

            var tabEmpresas = _db.TAB_ProdutosPrecosRegrasEmpresas.Where(x => x.CodProdutosPrecoRegras == cod).ToList();
            _db.TAB_ProdutosPrecosRegrasEmpresas.RemoveRange(tabEmpresas);

            var tabProdutos = _db.TAB_ProdutosPrecosRegrasProdutos.Where(x => x.CodProdutosPrecoRegras == cod).ToList();
            _db.TAB_ProdutosPrecosRegrasProdutos.RemoveRange(tabProdutos);

            var tabProdutoGrupos = _db.TAB_ProdutosPrecosRegrasProdutosGrupos.Where(x => x.CodProdutosPrecoRegras == cod).ToList();
            _db.TAB_ProdutosPrecosRegrasProdutosGrupos.RemoveRange(tabProdutoGrupos);

            var tabProdutosMarcas = _db.TAB_ProdutosPrecosRegrasProdutosMarcas.Where(x => x.CodProdutosPrecoRegras == cod).ToList();
            _db.TAB_ProdutosPrecosRegrasProdutosMarcas.RemoveRange(tabProdutosMarcas);

            var tabPrecosTipos = _db.TAB_ProdutosPrecosRegrasProdutosPrecosTipos.Where(x => x.CodProdutosPrecoRegras == cod).ToList();
            _db.TAB_ProdutosPrecosRegrasProdutosPrecosTipos.RemoveRange(tabPrecosTipos);

            var tabGrupoSimilaridade = _db.TAB_ProdutosPrecosRegrasGrupoSimilaridade.Where(x => x.CodProdutosPrecoRegras == cod).ToList();
            _db.TAB_ProdutosPrecosRegrasGrupoSimilaridade.RemoveRange(tabGrupoSimilaridade);

            // With false, the removals wait for a later SaveChanges, as Gravar relies on.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
