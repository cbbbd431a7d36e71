/*
 * Base class for message providers. The three send methods do not send anything here. When
 * Whatsapp settings are present they only record history through GravarMensagem, using this
 * class's context. Template, media and connection methods return null or false, or do nothing,
 * until a subclass overrides them. Subclasses cannot reach _db; building through the parameterless
 * path gives them a new context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Mensagens;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores.Entidades;
using Jalritor.Integracoes.MensagemInstantanea.KingSMS;
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Provedores
{
    public abstract class Provedor
    {
        private readonly DataBaseEntities _db;

        public Provedor(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// A message without Whatsapp settings is silently skipped, so nothing is recorded for it.
        /// </summary>
        public virtual void EnviarMensagem(ParametrosEnvioMensagem envioMensagem)
        {
             if(envioMensagem.Whatsapp != null) new GravarMensagem(_db).Gravar(envioMensagem);
        }

        public virtual void EnviarMensagemDocumento(ParametrosEnvioMensagem envioMensagem)
        {
            if (envioMensagem.Whatsapp != null) new GravarMensagem(_db).Gravar(envioMensagem);
        }

        public virtual void EnviarRespostaPadrao(ParametrosEnvioMensagem envioMensagem)
        {
            if (envioMensagem.Whatsapp != null) new GravarMensagem(_db).Gravar(envioMensagem);
        }

        /// <summary>
        /// Callers of the template and media methods on a provider that does not override them get
        /// null back and must check for it.
        /// </summary>
        public virtual MV_RetornoCriacaoTemplate CriarTemplate(MV_CriarEditarTemplate parametros)
        {
            return null;
        }

        public virtual MV_RetornoCriacaoTemplate EditarTemplate(MV_CriarEditarTemplate parametros)
        {
            return null;
        }

        public virtual void ExcluirTemplate(MV_ExcluirTemplate parametros)
        {
        }

        public virtual string SalvarMidia(MV_SalvarMidia parametros)
        {
            return null;
        }

        /// <summary>
        /// Returns false unless a subclass overrides it, so a provider without its own check
        /// reports no communication.
        /// </summary>
        public virtual bool TestarComunicacao()
        {
            return false;
        }
    }
}
