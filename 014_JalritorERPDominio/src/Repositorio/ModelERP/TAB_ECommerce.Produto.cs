// Members of TAB_ECommerce that the product, price, sale and purchase rules read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ECommerce
    {
        public string FormulaEstoqueDisponivel { get; set; }
    }
}
