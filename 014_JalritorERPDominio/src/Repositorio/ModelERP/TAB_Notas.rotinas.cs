// Members of TAB_Notas that the note notice mail (EmailNota) reads and writes: whether the
// customer's notice went out (1) and the error of a failed one, and the description of a file the
// user attached to the mail; and whether the Giver routine sent the note; the map leaves the
// columns to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Notas
    {
        public int? EmailEnviado { get; set; }
        public string MensagemErroEnvioEmail { get; set; }
        public string ArquivoAnexoEmailDescricao { get; set; }
        public bool? IntegradaGiver { get; set; }
    }
}
