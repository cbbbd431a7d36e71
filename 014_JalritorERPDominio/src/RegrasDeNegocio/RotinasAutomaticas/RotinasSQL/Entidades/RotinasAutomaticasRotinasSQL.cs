/*
 * Input to GravarRotinasAutomaticasRotinasSQL.Gravar: Cod above zero means an update of that row,
 * and zero or less means an insert.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.RotinasSQL.Entidades {
	public class RotinasAutomaticasRotinasSQL {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string ExpressaoCrontab { get; set; }
        public string SQLExecutar { get; set; }
        public bool NaoEnviarAvisoFalha { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public int? CodUsuariosMensagemFalha { get; set; }
        public string EmailFalha { get; set; }
	}
}
