/*
 * Loads a purchase requisition by code and throws a business-rule error when none exists.
 * ProximoCodigo returns whatever ConsultarMaxIdentity reports for the requisitions table.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras
{
    public class PesquisarRequisicoesCompras
    {
        private DataBaseEntities _db;

        public PesquisarRequisicoesCompras(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_RequisicoesCompras Pesquisar(int cod)
        {
            var requisicaoCompra = _db.TAB_RequisicoesCompras.Find(cod);

            // Callers never receive null; a missing code always surfaces as this exception.
            if (requisicaoCompra == null)
                throw new RegraDeNegocioException("Requisição de compra não encontrada!");

            return requisicaoCompra;
        }

        public int ProximoCodigo()
        {
            return _db.ConsultarMaxIdentity<TAB_RequisicoesCompras>();
        }
    }
}
