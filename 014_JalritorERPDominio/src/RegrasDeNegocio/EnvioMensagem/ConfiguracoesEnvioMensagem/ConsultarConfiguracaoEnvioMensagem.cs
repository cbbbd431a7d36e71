/*
 * Holds a database context for message-sending configuration queries, using the context the caller
 * passes in, or a new one when the argument is null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem
{
    public class ConsultarConfiguracaoEnvioMensagem
    {
        private DataBaseEntities db;

        public ConsultarConfiguracaoEnvioMensagem(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

    }
}
