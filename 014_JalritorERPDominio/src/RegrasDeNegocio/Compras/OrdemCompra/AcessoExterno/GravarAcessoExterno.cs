/*
 * Inserts or updates an external access record of a purchase order from an MV_AcessoExterno.
 * Gravar copies the order, client and token onto a new or loaded entity and validates it against
 * the shared context. It then attaches the entity as modified or adds it. It saves only when
 * asked, so several writes on the same context can be committed together.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.AcessoExterno.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.AcessoExterno
{
    public class GravarAcessoExterno
    {
        private DataBaseEntities _db;

        public GravarAcessoExterno(DataBaseEntities db = null)
        {
            if (db == null)
                this._db = new DataBaseEntities();
            else
                this._db = db;
        }

        public ModelERP.TAB_OrdemCompraAcessoExterno Gravar(MV_AcessoExterno mvAcessoExterno, bool persisteEntidade = false)
        {
            try
            {
                ModelERP.TAB_OrdemCompraAcessoExterno entidade;
                Util.TipoDeValidacao tipoValidacao = Util.TipoDeValidacao.INSERT;

                // A Cod above zero means an update; PesquisarAcessoExterno shares this context and
                // throws when the row does not exist.
                if (mvAcessoExterno.Cod > 0)
                {
                    entidade = new PesquisarAcessoExterno(this._db).Pesquisar(mvAcessoExterno.Cod);
                    tipoValidacao = Util.TipoDeValidacao.CHANGE;
                }
                else
                {
                    entidade = new ModelERP.TAB_OrdemCompraAcessoExterno();
                }

                entidade.CodOrdemCompras = mvAcessoExterno.CodOrdemCompras;
                entidade.CodClientes = mvAcessoExterno.CodClientes;
                entidade.Token = mvAcessoExterno.Token;
                entidade.Validar(tipoValidacao, this._db);

                if (tipoValidacao == Util.TipoDeValidacao.CHANGE)
                    this._db.Entry(entidade).State = EntityState.Modified;
                else
                    this._db.TAB_OrdemCompraAcessoExterno.Add(entidade);

                // Without persisteEntidade the change stays pending in the context until the
                // caller runs SaveChanges.
                if (persisteEntidade)
                    this._db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business errors are rethrown with the same message and the original as the inner
                // exception; other exceptions pass through unwrapped.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
