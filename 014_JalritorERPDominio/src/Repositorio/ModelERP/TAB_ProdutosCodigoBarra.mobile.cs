// Members of TAB_ProdutosCodigoBarra that the mobile API's barcodes read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosCodigoBarra
    {
        public byte? Tipo { get; set; }
        public DateTime? DataUltimaAlteracao { get; set; }
    }
}
