/*
 * Returns one TAB_ECommerceProdutosPrecosTipos row by key through Find, which checks entities
 * already tracked by _db first. It throws RegraDeNegocioException instead of returning null when
 * no row matches.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.ProdutosPrecosTipos
{
    public class PesquisarECommerceProdutosPrecosTipos
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Without a passed context, a new DataBaseEntities is created here and tracks the returned
        /// entity.
        /// </summary>
        public PesquisarECommerceProdutosPrecosTipos(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public TAB_ECommerceProdutosPrecosTipos Pesquisar(int cod)
        {
            var tabECommerceProdutosPrecosTipos = _db.TAB_ECommerceProdutosPrecosTipos.Find(cod);
            if (tabECommerceProdutosPrecosTipos == null) throw new RegraDeNegocioException("Tabela de preço do e-commerce não encontrada!");

            return tabECommerceProdutosPrecosTipos;
        }
    }
}
