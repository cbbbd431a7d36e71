using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosCentrosCusto
{
    public class ExcluirTitulosCentrosCusto
    {
        private DataBaseEntities _db;

        public ExcluirTitulosCentrosCusto(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Removes the cost-centre rows with the given codes; codes with no row are skipped. With
        /// persisteEntidade false the removal waits for the caller's SaveChanges.
        /// </summary>
        public void Excluir(List<int> codigos, bool persisteEntidade = true)
        {
            var centrosCusto = _db.TAB_FinanceiroTitulosCentrosCusto.Where(cc => codigos.Contains(cc.Cod)).ToList();

            foreach (var centroCusto in centrosCusto)
                centroCusto.Validar(TipoDeValidacao.Excluir, _db);

            _db.TAB_FinanceiroTitulosCentrosCusto.RemoveRange(centrosCusto);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
