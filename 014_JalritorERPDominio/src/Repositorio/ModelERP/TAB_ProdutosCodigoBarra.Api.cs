// Members of TAB_ProdutosCodigoBarra that the PDV (Calterio) and mobile APIs' barcodes read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosCodigoBarra
    {
        public string CodigoBarra { get; set; }
    }
}
