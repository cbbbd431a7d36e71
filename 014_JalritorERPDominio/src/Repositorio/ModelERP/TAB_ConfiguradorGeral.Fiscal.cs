// Settings of TAB_ConfiguradorGeral that the fiscal rules read (the REINF layout in use, the RAT rate taken
// out of the Funrural); the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        public bool? UtilizarReinf2 { get; set; }
        public decimal? AliquotaRAT { get; set; }
    }
}
