// Members of TAB_Empresas that the state pesticide integrations (RegrasDeNegocio/IntegracaoAgrotoxicos:
// SISDEV, SIGEN+, SIDAGO) read; the map leaves the columns to EF's conventions. A TipoAmbiente of 0
// means the integration is not configured for the company.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Empresas
    {
        public byte TipoAmbienteSISDEV { get; set; }
        public string HashAcessoSISDEV { get; set; }
        public byte TipoAmbienteSIGEN { get; set; }
        public string UsuarioResponsavelLegalSIGEN { get; set; }
        public string SenhaResponsavelLegalSIGEN { get; set; }
        public byte TipoAmbienteSIDAGO { get; set; }
        public string ChaveSIDAGO { get; set; }
    }
}
