/*
 * Creates or updates the row that links a client to a purchase order, with its emails, freight,
 * payment terms, delivery date and discount. Gravar loads the row by Cod or starts a new one,
 * copies every field from MV_Clientes, including nulls, and validates it with the shared context.
 * It then marks the row modified or adds it. Saving is left to the caller unless persisteEntidade
 * is true.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Clientes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Clientes
{
    public class GravarClientes
    {
        private DataBaseEntities _db;

        public GravarClientes(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public ModelERP.TAB_OrdemCompraClientes Gravar(MV_Clientes mvClientes, bool persisteEntidade)
        {
            try
            {
                ModelERP.TAB_OrdemCompraClientes entidade;
                var tipoValidacao = Util.TipoDeValidacao.INSERT;

                if (mvClientes.Cod > 0)
                {
                    // Find reads from the context first, so a row loaded earlier on this context
                    // is returned without another fetch.
                    entidade = this._db.TAB_OrdemCompraClientes.Find(mvClientes.Cod);
                    if (entidade == null)
                        throw new RegraDeNegocioException("Cliente da cotação de compra não encontrado!");

                    tipoValidacao = Util.TipoDeValidacao.CHANGE;
                }
                else
                {
                    entidade = new ModelERP.TAB_OrdemCompraClientes();
                }

                // All fields are overwritten, so a null in the model clears the stored value on
                // update.
                entidade.CodOrdemCompra = mvClientes.CodOrdemCompra;
                entidade.CodClientes = mvClientes.CodClientes;
                entidade.Emails = mvClientes.Emails;
                entidade.Frete = mvClientes.Frete;
                entidade.TipoFrete = mvClientes.TipoFrete;
                entidade.Observacoes = mvClientes.Observacoes;
                entidade.CondicoesPagamento = mvClientes.CondicoesPagamento;
                entidade.DataEntrega = mvClientes.DataEntrega;
                entidade.ValorDesconto = mvClientes.ValorDesconto;
                entidade.Validar(tipoValidacao, this._db);

                // Marking the state Modified makes the update write every column, not only the
                // ones that changed.
                if (tipoValidacao == Util.TipoDeValidacao.CHANGE)
                    this._db.Entry(entidade).State = EntityState.Modified;
                else
                    this._db.TAB_OrdemCompraClientes.Add(entidade);

                if (persisteEntidade)
                    this._db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
