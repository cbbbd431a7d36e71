// Members of TAB_NCM that the PDV (Calterio) API's companies read; the map leaves them to EF's
// conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_NCM
    {
        public string UF { get; set; }
        public string Chave { get; set; }
    }
}
