/*
 * Converts an order interaction view model into a TAB_PedidosInteracoes row, validates it for
 * saving and adds it to the context. When persisteEntidade is false, saving is left to the caller,
 * so several rows can be committed in one SaveChanges on a shared context passed to the
 * constructor.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Interacoes.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Interacoes
{
    public class GravarInteracao
    {
        private DataBaseEntities db;

        public GravarInteracao(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns the tracked entity even when it is not saved, so the caller can link it or save
        /// it later; business-rule errors are rethrown wrapped, and any other exception passes
        /// through unchanged.
        /// </summary>
        public TAB_PedidosInteracoes Gravar(MV_PedidoInteracoes interacao, bool persisteEntidade)
        {
            TAB_PedidosInteracoes tabPedidoInteracao = new TAB_PedidosInteracoes();

            try
            {
                tabPedidoInteracao.CodPedidos = interacao.CodPedidos;
                tabPedidoInteracao.CodUsuarios = interacao.CodUsuarios;
                tabPedidoInteracao.Data = interacao.Data;
                tabPedidoInteracao.Status = interacao.Status;
                tabPedidoInteracao.Texto = interacao.Texto;

                tabPedidoInteracao.Validar(Jalritor.Util.TipoDeValidacao.Salvar, db);

                db.TAB_PedidosInteracoes.Add(tabPedidoInteracao);

                if (persisteEntidade)
                    db.SaveChanges();

                return tabPedidoInteracao;
            }
            catch (RegraDeNegocioException rdnEx)
            {
                throw new RegraDeNegocioException(rdnEx.Message, rdnEx);
            }
        }
    }
}
