/*
 * Inserts one de-para row. The view model is mapped to its table entity, validated for inclusion
 * against the same context, then added and saved.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.DePara.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.DePara
{
    public class GravarDePara
    {
        private DataBaseEntities _db;

        public GravarDePara(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Gravar(MV_DeParaEnvioMensagem mvDePara)
        {
            Repositorio.ModelERP.TAB_ConfiguradorEnvioMensagemDeParaTemplate entidade = mvDePara.MapearEntidade();
            // Validation runs before Add, on the same context that SaveChanges later uses.
            entidade.Validar(Util.TipoDeValidacao.Inclusao, _db);
            _db.TAB_ConfiguradorEnvioMensagemDeParaTemplate.Add(entidade);
            _db.SaveChanges();
        }
    }
}
