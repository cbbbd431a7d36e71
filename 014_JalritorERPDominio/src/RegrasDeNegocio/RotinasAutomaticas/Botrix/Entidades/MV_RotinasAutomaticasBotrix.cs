/*
 * Input model for GravarRotinasAutomaticasBotrix.Gravar: Edit chooses an update of row Cod over an
 * insert, and the remaining fields are copied onto the stored configuration.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix.Entidades {
    public class MV_RotinasAutomaticasBotrix {
        public int Cod { get; set; }
        public string Token { get; set; }
        public bool NaoEnviarAvisoFalha { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public string EmailFalha { get; set; }
        public int? CodUsuariosMensagemFalha { get; set; }
        public bool Edit { get; set; }
    }
}
