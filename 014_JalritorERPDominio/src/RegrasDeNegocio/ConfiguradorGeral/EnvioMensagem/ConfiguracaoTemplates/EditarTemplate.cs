/*
 * Persists a status change for a stored message template. The row is loaded by the view model's
 * Cod key, only its Status is copied across, and the change is saved at once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Componentes;
using System.Data.Entity;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.Chat;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracaoTemplates
{
    public class EditarTemplate
    {
        private readonly DataBaseEntities _db;

        /// <summary>
        /// When no context is passed, a new DataBaseEntities is created and kept for this
        /// instance's lifetime. Passing one lets the update share a caller's context.
        /// </summary>
        public EditarTemplate(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Editar(MV_TemplatesMensagens mvTemplatesMensagens, bool atualizarTemplateIntegracao)
        {
            TAB_TemplatesMensagens templateBanco = _db.TAB_TemplatesMensagens.Find(mvTemplatesMensagens.Cod);

            templateBanco.Status = mvTemplatesMensagens.Status;
            _db.Entry(templateBanco).State = EntityState.Modified;

            _db.SaveChanges();
        }
    }
}
