/*
 * Returns one payroll record by primary key via Find. It throws RegraDeNegocioException with a
 * fixed message when no row exists, so callers never get null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ExclusaoBaseCalculoCooperativas.Entidades;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.FolhaSalario
{
    public class PesquisarFolhaSalario
    {
        private DataBaseEntities _db;
        public PesquisarFolhaSalario(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_EFDContribuicoesM350 Pesquisar(int cod)
        {
            // Find first checks entities already tracked by _db, so with a shared context the
            // result can include unsaved changes.
            var exclusaoBaseCooperativa = _db.TAB_EFDContribuicoesM350.Find(cod);

            if (exclusaoBaseCooperativa == null)
                throw new RegraDeNegocioException("Registro da Folha de Salário pesquisado não foi encontrado.");

            return exclusaoBaseCooperativa;
        }

    }
}
