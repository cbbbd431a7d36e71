// Members of agrotoxico_TAB_ART (the responsible technician) that the state pesticide integrations
// (RegrasDeNegocio/IntegracaoAgrotoxicos) and GravarResponsavelTecnico (its digital certificate)
// read and write; the map leaves the columns to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    public partial class agrotoxico_TAB_ART
    {
        public string UsuarioIntegracoesEstaduais { get; set; }
        public string SenhaIntegracoesEstaduais { get; set; }
        public byte[] CertificadoDigital { get; set; }
        public string SenhaCertificadoDigital { get; set; }
        public bool? AssinarDigitalmenteQuandoEmiteReceita { get; set; }
    }
}
