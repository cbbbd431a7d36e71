// Members of TAB_Empresas that the REINF rules read (the contributor's registration, its accountant, the
// REINF environment and obligations, the head office); the map leaves them to EF's conventions (a column
// of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Empresas
    {
        public string CPF { get; set; }
        public string NumeroCAEPF { get; set; }
        public bool? TipoPessoa { get; set; }
        public string Contador { get; set; }
        public string CPFContador { get; set; }
        public string TelefoneContador { get; set; }
        public string EmailContador { get; set; }
        public byte? TipoAmbienteReinf { get; set; }
        public byte? ClassificacaoTributariaReinf { get; set; }
        public bool? ObrigatoriedadeECD { get; set; }
        public bool? DesoneracaoFolhaPagamentoReinf { get; set; }
        public byte? SituacaoPessoaJuridicaReinf { get; set; }
        public string MesAnoObrigatoriedadeReinf { get; set; }
        public bool UsarCertificadoMatrizReinf { get; set; }
    }
}
