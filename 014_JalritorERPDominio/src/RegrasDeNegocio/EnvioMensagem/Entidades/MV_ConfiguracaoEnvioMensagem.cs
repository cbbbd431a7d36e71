/*
 * Input model for saving a message-sending configuration. Edit chooses between updating the row
 * with key Cod and inserting a new one.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Entidades
{
    public class MV_ConfiguracaoEnvioMensagem
    {
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public TipoProvedorEnvioMensagem TipoProvedor { get; set; }
        /// <summary>
        /// Null means the configuration is not tied to a single company.
        /// </summary>
        public int? CodEmpresas { get; set; }
        public string Usuario { get; set; }
        public string Senha { get; set; }
        public TipoAmbienteEnvioMensagem TipoAmbiente { get; set; }
        public bool HabilitarEnvioSMSLongo { get; set; }
        public string TextoNota { get; set; }
        public string TextoRomaneio { get; set; }
    }
}
