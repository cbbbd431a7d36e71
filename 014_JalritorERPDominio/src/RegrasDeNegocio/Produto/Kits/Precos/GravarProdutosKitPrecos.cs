/*
 * Creates or updates a kit price row from MV_ProdutosKitPrecos. Gravar builds a new entity, or,
 * when Edit is set, replaces it with the row found by Cod. It then copies the kit code, price type
 * and price, validates the entity, and adds it or marks it modified. SaveChanges runs only when
 * persisteEntidade is true.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Precos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Kits.Precos
{
    public class GravarProdutosKitPrecos
    {
        private DataBaseEntities _db;

        public GravarProdutosKitPrecos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Grava as informações de preços de produtos do kit com base nos dados passados no objeto mvProdutosKitPrecos
        /// </summary>
        /// <param name="mvProdutosKitPrecos">Objeto com os dados </param>
        /// <param name="produtosKit">Objeto do tipo Kits</param>
        /// <param name="persisteEntidade">Se falso os dados irão apenas persistir em memoria, sem gravar no banco de dados.</param>
        public TAB_ProdutosKitPrecos Gravar(MV_ProdutosKitPrecos mvProdutosKitPrecos, TAB_ProdutosKit produtosKit, bool persisteEntidade)
        {
            try
            {
                var produtosKitprecos = new TAB_ProdutosKitPrecos();

                var validacao = TipoDeValidacao.Incluir;

                // The kit navigation is set on the new entity before the Edit branch. When
                // editing, that entity is replaced by the one found, so the passed kit object is
                // not applied to edits.
                if (produtosKit != null)
                    produtosKitprecos.TAB_ProdutosKit = produtosKit;

                if (mvProdutosKitPrecos.Edit)
                {
                    produtosKitprecos = _db.TAB_ProdutosKitPrecos.Find(mvProdutosKitPrecos.Cod);

                    if (produtosKitprecos == null)
                        throw new RegraDeNegocioException("Produto do kit não encontrado para ser editado.");

                    validacao = TipoDeValidacao.Editar;
                }

                // These fields are assigned in both modes; CodProdutosKit comes from the view
                // model even when a kit object was attached above.
                produtosKitprecos.CodProdutosKit = mvProdutosKitPrecos.CodProdutosKit;
                produtosKitprecos.CodProdutosPrecosTipos = mvProdutosKitPrecos.CodProdutosPrecosTipos;
                produtosKitprecos.Preco = mvProdutosKitPrecos.Preco;
                // Validar sees the final field values and applies the rules of the insert or edit
                // mode chosen above.
                produtosKitprecos.Validar(validacao, _db);

                if (mvProdutosKitPrecos.Edit)
                    _db.Entry(produtosKitprecos).State = EntityState.Modified;
                else
                    _db.TAB_ProdutosKitPrecos.Add(produtosKitprecos);

                if (persisteEntidade)
                    _db.SaveChanges();

                return produtosKitprecos;
            }
            catch (RegraDeNegocioException e)
            {
                // A business-rule exception is rethrown with the same message and the original
                // kept as the inner exception; any other exception passes through unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
