// Members of TAB_KardexHistoricosCustos that the product, price, sale and purchase rules read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_KardexHistoricosCustos
    {
        public decimal? ValorICMSCTE { get; set; }
        public decimal? ValorSeguro { get; set; }
        public decimal? ValorIcmsSTRetidoCompra { get; set; }
        public decimal? ValorDevolvido { get; set; }
    }
}
