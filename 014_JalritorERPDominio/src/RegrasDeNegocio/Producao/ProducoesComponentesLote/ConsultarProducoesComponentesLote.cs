/*
 * Sums the quantities of every lot row linked to one production component. The read uses no change
 * tracking and runs on either the caller's context, which keeps it in the same unit of work, or a
 * new one.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Lote.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Producao.ProducoesComponentesLote
{
    public class ConsultarProducoesComponentesLote
    {
        private DataBaseEntities _db;

        #region Construct
        public ConsultarProducoesComponentesLote(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        #endregion

        #region TotalAdicionado

        /// <summary>
        /// Consulta a quantidade total adicionada no componente
        /// </summary>
        public decimal TotalAdicionado(int codProducoesComponentes)
        {
            // Sum over a nullable column gives null when no rows match, and the ?? 0 turns that
            // into zero. A component with no lots therefore reports 0, not null.
            return _db.TAB_ProducoesComponentesLote.AsNoTracking().Where(itl =>
                                                    itl.CodProducoesComponentes == codProducoesComponentes)
                                                    .Sum(itl => itl.Quantidade) ?? 0;
        }
        #endregion
    }
}
