// An interaction on CRM activities, which moves them to a status and a responsible user and logs
// it.
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades
{
    public class InteragirAtividades
    {
        private DataBaseEntities _db;

        public InteragirAtividades(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// For each activity: a finished one is left unchanged (as the text updates do); otherwise
        /// it takes the status, the responsible user and the forecast given (0 or no date keeps the
        /// stored one), is validated for its origin, and gets a log entry with the status, the
        /// interacting user, now and the interaction text. One SaveChanges writes them all; an
        /// unknown activity is refused before anything is saved.
        /// </summary>
        public void Interagir(Interagir interagir, Origem origem)
        {
            foreach (int codAtividades in interagir.CodAtividades)
            {
                var atividade = _db.crm_TAB_Atividades.Find(codAtividades);
                if (atividade == null)
                    throw new RegraDeNegocioException("Atividade " + codAtividades + " não foi encontrada.");
                if (atividade.Finalizada == true)
                    continue;

                if (interagir.CodAtividadesStatus > 0)
                    atividade.Status = interagir.CodAtividadesStatus;
                if (interagir.CodUsuarioResponsavel > 0)
                    atividade.CodUsuariosResponsavel = interagir.CodUsuarioResponsavel;
                if (interagir.DataPrevisao != DateTime.MinValue)
                    atividade.DataPrevisao = interagir.DataPrevisao;

                atividade.Validar(Util.TipoDeValidacao.AoAtualizar, _db, origem);
                _db.Entry(atividade).State = System.Data.Entity.EntityState.Modified;

                _db.crm_TAB_AtividadesLog.Add(new crm_TAB_AtividadesLog
                {
                    CodAtividades = codAtividades,
                    Status = atividade.Status,
                    CodUsuarios = interagir.CodUsuarios > 0 ? interagir.CodUsuarios : (int?)null,
                    Data = DateTime.Now,
                    Texto = interagir.TextoInteracao
                });
            }

            _db.SaveChanges();
        }
    }
}
