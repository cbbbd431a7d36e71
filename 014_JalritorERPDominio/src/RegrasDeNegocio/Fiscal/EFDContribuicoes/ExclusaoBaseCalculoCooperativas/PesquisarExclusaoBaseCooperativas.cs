/*
 * Loads one cooperative base-exclusion row by primary key through the context's Find, which can
 * return an entity already tracked by _db without a query. A missing key becomes a
 * RegraDeNegocioException instead of a null return.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ExclusaoBaseCalculoCooperativas.Entidades;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ExclusaoBaseCalculoCooperativas
{
    public class PesquisarExclusaoBaseCooperativas
    {
        private DataBaseEntities _db;
        /// <summary>
        /// Passing the same context used by the save classes returns the tracked instance,
        /// including unsaved edits.
        /// </summary>
        public PesquisarExclusaoBaseCooperativas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_EFDContribuicoesExclusaoBaseCooperativa Pesquisar(int cod)
        {
            var exclusaoBaseCooperativa = _db.TAB_EFDContribuicoesExclusaoBaseCooperativa.Find(cod);

            if (exclusaoBaseCooperativa == null)
                throw new RegraDeNegocioException("Registro para Exclusão da Base de Cálculo pesquisado não foi encontrado.");

            return exclusaoBaseCooperativa;
        }

    }
}
