/*
 * Deletes one project risk type by key. It looks the row up, validates it for deletion against the
 * same context, removes it, and saves only when persisteEntidade is true. A missing key raises
 * RegraDeNegocioException.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.RiscosTipos
{
    public class ExcluirProjetosRiscosTipos
    {
        private DataBaseEntities _db { get; set; }
        public ExcluirProjetosRiscosTipos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        public void Excluir(int codProjetosRiscosTipos, bool persisteEntidade = true)
        {
            var agenda = _db.crm_TAB_ProjetosRiscosTipos.Find(codProjetosRiscosTipos);

            if (agenda == null)
                throw new RegraDeNegocioException("Tipo de Risco não foi encontrado para realizar a exclusão.");

            // Runs before Remove, so a failed check leaves the set unchanged. With
            // persisteEntidade false, the removal waits for the caller's SaveChanges.
            agenda.Validar(TipoDeValidacao.Excluir, _db);


            _db.crm_TAB_ProjetosRiscosTipos.Remove(agenda);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
