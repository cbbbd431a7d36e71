// Members of TAB_EspeciesSementes that the mobile API's seed species read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_EspeciesSementes
    {
        public string Descricao { get; set; }
        public string NomeCientifico { get; set; }
        public decimal? AreaMaximaBasica { get; set; }
        public decimal? AreaMaximaC1 { get; set; }
        public decimal? AreaMaximaC2 { get; set; }
        public decimal? AreaMaximaS1S2 { get; set; }
    }
}
