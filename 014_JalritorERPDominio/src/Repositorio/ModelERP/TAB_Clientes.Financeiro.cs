// Members of TAB_Clientes that the financial rules (titles, bank remittances and returns, card
// reconciliation, bank webhooks) read and write; the map leaves them to EF's conventions (a column of
// the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Clientes
    {
        public string CNPJ { get; set; }
        public string CPF { get; set; }
    }
}
