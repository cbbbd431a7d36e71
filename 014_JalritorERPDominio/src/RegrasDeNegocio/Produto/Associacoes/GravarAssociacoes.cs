/*
 * Inserts or updates a product association row from an MV_Associacoes view model. Gravar chooses
 * between insert and edit from the Editar flag. It copies the mapped fields onto either a new
 * entity or the row found by Cod, then runs the entity's own Validar check. After that it adds the
 * entity or marks it modified. SaveChanges runs only when persisteEntidade is true, so a caller
 * sharing the context can commit this together with other changes.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Associacoes.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Associacoes
{
    public class GravarAssociacoes
    {
        private readonly DataBaseEntities _db;

        public GravarAssociacoes(DataBaseEntities db = null)
        {
            // The null-coalescing form keeps the caller's context when one is given, so this write
            // joins the caller's pending changes.
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Grava as informações de TAB_ProdutosFornecedoresAssociar com base nos dados passados no objeto mvAssociacoes
        /// </summary>
        /// <param name="mvAssociacoes">Objeto com os dados </param>
        /// <param name="persisteEntidade">Se falso os dados irão apenas persistir em memoria, sem gravar no banco de dados.</param>
        public TAB_ProdutosFornecedoresAssociar Gravar(MV_Associacoes mvAssociacoes, bool persisteEntidade, bool avisarAssociacaoExistente = false)
        {
            try
            {
                var tabProdutosFornecedoresAssociar = new TAB_ProdutosFornecedoresAssociar();

                // Validation mode starts as insert and switches to edit only after the existing
                // row has been found.
                var validacao = TipoDeValidacao.Incluir;

                if (mvAssociacoes.Editar)
                {
                    tabProdutosFornecedoresAssociar = _db.TAB_ProdutosFornecedoresAssociar.Find(mvAssociacoes.Cod);

                    if (tabProdutosFornecedoresAssociar == null)
                        throw new RegraDeNegocioException("Associação não encontrada para ser editada.");

                    validacao = TipoDeValidacao.Editar;
                }

                // Cod is copied in both modes; on insert it carries whatever value the view model
                // holds.
                tabProdutosFornecedoresAssociar.Cod = mvAssociacoes.Cod;
                tabProdutosFornecedoresAssociar.CodProdutos = mvAssociacoes.CodProdutos;
                tabProdutosFornecedoresAssociar.CodClientes = mvAssociacoes.CodClientes;
                tabProdutosFornecedoresAssociar.CodEmpresas = mvAssociacoes.CodEmpresas;
                tabProdutosFornecedoresAssociar.CodProdutosAssociar = mvAssociacoes.CodProdutosAssociar;
                tabProdutosFornecedoresAssociar.Multiplicador = mvAssociacoes.Multiplicador;
                tabProdutosFornecedoresAssociar.CodigoBarras = mvAssociacoes.CodigoBarras;
                tabProdutosFornecedoresAssociar.Divisor = mvAssociacoes.Divisor;

                // Validar runs only after every field is set, so it checks the final values, and a
                // failure stops the method before the entity is added or marked modified.
                tabProdutosFornecedoresAssociar.Validar(validacao, _db, false);

                // An edited entity already came from Find, so setting Modified flags all of its
                // columns for update; a new entity is added instead.
                if (mvAssociacoes.Editar)
                    _db.Entry(tabProdutosFornecedoresAssociar).State = EntityState.Modified;
                else
                    _db.TAB_ProdutosFornecedoresAssociar.Add(tabProdutosFornecedoresAssociar);

                if (persisteEntidade)
                    _db.SaveChanges();

                return tabProdutosFornecedoresAssociar;
            }
            catch (RegraDeNegocioException e)
            {
                // A business-rule failure is rethrown as a new exception with the same message and
                // the original kept as the inner exception; other exceptions pass through
                // unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
