/*
 * Inserts or updates the row that links a client to a store and holds its integration code. Gravar
 * checks the row against the entity's own rules before the change is tracked. It picks insert or
 * update from Cod, copies CodigoClienteIntegracao, runs Validar in the matching mode against the
 * shared context, and then either marks the row modified or adds it. With persisteEntidade false
 * nothing is saved, so a later SaveChanges on the same DataBaseEntities writes it.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosECommerce.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes
{
    /// <summary>
    /// Records a client's code at a store (TAB_ClientesECommerce).
    /// </summary>
    public class GravarClientesECommerce
    {
        private DataBaseEntities _db;

        public GravarClientesECommerce(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// A Cod above zero updates that row's code; otherwise a new row links the client to the
        /// store. The entity's rules refuse a second row for the same client and store.
        /// </summary>
        public TAB_ClientesECommerce Gravar(MV_ClientesECommerce mvClientesECommerce, bool persisteEntidade)
        {
            try
            {
                TAB_ClientesECommerce tabClientesECommerce;
                // Insert unless a positive Cod finds a stored row; both Validar and the tracking
                // step below follow this value.
                var tipoValidacao = TipoDeValidacao.Insert;
                if (mvClientesECommerce.Cod > 0)
                {
                    tabClientesECommerce = _db.TAB_ClientesECommerce.Find(mvClientesECommerce.Cod);
                    if (tabClientesECommerce == null)
                        throw new RegraDeNegocioException("Cliente do e-commerce não encontrado!");

                    tipoValidacao = TipoDeValidacao.Update;
                }
                else
                {
                    // Only new rows take CodClientes and CodECommerce, so an update keeps the
                    // stored client and store.
                    tabClientesECommerce = new TAB_ClientesECommerce
                    {
                        CodClientes = mvClientesECommerce.CodClientes,
                        CodECommerce = mvClientesECommerce.CodECommerce
                    };
                }

                tabClientesECommerce.CodigoClienteIntegracao = mvClientesECommerce.CodigoClienteIntegracao;
                tabClientesECommerce.Validar(tipoValidacao, _db);

                if (tipoValidacao == TipoDeValidacao.Update)
                    _db.Entry(tabClientesECommerce).State = EntityState.Modified;
                else
                    _db.TAB_ClientesECommerce.Add(tabClientesECommerce);

                if (persisteEntidade)
                    _db.SaveChanges();

                return tabClientesECommerce;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are thrown again with the same message and the original as
                // inner exception; other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
