/*
 * Reads external price rows: either one item's price under a given access link, or every price
 * under that link.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Linq;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Externo.Precos
{
    public class PesquisarPrecos
    {
        private DataBaseEntities _db;

        public PesquisarPrecos(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns null when nothing matches; if several rows share the item and link, the first
        /// one the database returns wins.
        /// </summary>
        public ModelERP.TAB_OrdemCompraPrecosExterno PesquisaCotacaoCompraPrecoExterno(int codCotacaoCompraItem, int codOrdemCompraAcessoExterno)
        {
            return this._db.TAB_OrdemCompraPrecosExterno
                .Where(pre => pre.CodOrdemCompraItens == codCotacaoCompraItem 
                    && pre.CodOrdemCompraAcessoExterno == codOrdemCompraAcessoExterno)
                .FirstOrDefault();
        }

        /// <summary>
        /// Returns an empty list when the link has no prices.
        /// </summary>
        public List<ModelERP.TAB_OrdemCompraPrecosExterno> Pesquisar(int codOrdemCompraAcessoExterno)
        {
            return this._db.TAB_OrdemCompraPrecosExterno
                .Where(pre => pre.CodOrdemCompraAcessoExterno == codOrdemCompraAcessoExterno)                
                .ToList();
        }
    }
}
