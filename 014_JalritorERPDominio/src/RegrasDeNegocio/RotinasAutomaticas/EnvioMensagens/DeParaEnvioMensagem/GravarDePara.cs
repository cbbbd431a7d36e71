/*
 * Inserts a single tag-to-component mapping. The view model is turned into an entity, validated as
 * an insert against the database, then added and saved at once.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.DeParaEnvioMensagem
{
    public class GravarDePara
    {
        private DataBaseEntities _db;

        public GravarDePara(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Gravar(MV_RotinasAutomaticasEnvioMensagensDePara mvDePara)
        {
            // The entity takes its parent link from CodRotinasAutomaticasEnvioMensagens, so that
            // property must be set on the view model before calling.
            var mapeamentoEntidade = mvDePara.MapearEntidade();

            mapeamentoEntidade.Validar(TipoDeValidacao.Inserir, _db);

            _db.TAB_RotinasAutomaticasEnvioMensagensDePara.Add(mapeamentoEntidade);

            _db.SaveChanges();
        }
    }
}
