/*
 * Records a priority change of a CRM activity as a new crm_TAB_AtividadesAlteracoesPrioridades
 * row, stamped with the current time and the acting user.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Prioridades.AlteracaoPrioridades.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Prioridades.AlteracaoPrioridades
{
    public class GravarAlteracoesPrioridades
    {
        private DataBaseEntities _db;

        public GravarAlteracoesPrioridades(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void Gravar(MV_AlteracaoPrioridade mvAlteracaoPrioridade, bool persistirEntidade)
        {
            // A CodUsuarios of 0 or less falls back to the session user's CodContatos. For
            // example, 0 gives the logged-in contact, while 12 keeps 12.
            var codContatos = mvAlteracaoPrioridade.CodUsuarios > 0 ? mvAlteracaoPrioridade.CodUsuarios : _db.SessionUser.CodContatos;

            // A null Motivo is stored as an empty string.
            var alteracaoPrioridade = new crm_TAB_AtividadesAlteracoesPrioridades
            {
                CodAtividades = mvAlteracaoPrioridade.CodAtividades,
                CodAtividadesPrioridades = mvAlteracaoPrioridade.CodAtividadesPrioridades,
                Motivo = mvAlteracaoPrioridade.Motivo ?? "",
                Data = Evvavex.Util.ConversorHelper.Date(DateTime.Now),
                CodUsuarios = codContatos
            };

            _db.crm_TAB_AtividadesAlteracoesPrioridades.Add(alteracaoPrioridade);
            // With persistirEntidade false, the row stays pending so the caller can save it
            // together with other changes.
            if (persistirEntidade)
                _db.SaveChanges();
        }
    }
}
