// Members of TAB_Embalagens that the seed packaging rule (RegrasDeNegocio/Sementes/Embalagens) reads;
// the map leaves the columns to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Embalagens
    {
        public byte? Tipo { get; set; }
        public decimal? Quantidade { get; set; }
    }
}
