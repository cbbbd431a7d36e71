/*
 * Loads one origin per company record by key. It raises a business rule exception when none exists
 * instead of returning null, so callers can use the result directly.
 */
#region .

using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.OrigemEmpresa
{
    public class PesquisarOrigemEmpresa
    {
        private DataBaseEntities db;

        #region .
        /// <summary>
        /// Uses a given context when one is passed, so the returned entity stays tracked by the
        /// caller's context; otherwise it opens its own.
        /// </summary>
        public PesquisarOrigemEmpresa(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
        #endregion

        #region .

        public TAB_ProdutosOrigemEmpresa Pesquisar(int cod)
        {
            var origemEmpresa = db.TAB_ProdutosOrigemEmpresa.Find(cod);

            if (origemEmpresa == null)
                throw new RegraDeNegocioException("Origem do produto/empresa pesquisada não foi encontrada.");

            return origemEmpresa;
        }
        #endregion
    }
}
