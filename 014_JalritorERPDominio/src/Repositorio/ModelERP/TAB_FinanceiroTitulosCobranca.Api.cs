// Members of TAB_FinanceiroTitulosCobranca that the collection notes (GravarTitulosCobranca, called
// by the automatic e-mail routine) write; the map leaves them to EF's conventions (a column of the
// same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroTitulosCobranca
    {
        public DateTime? Data { get; set; }
        public string Texto { get; set; }
    }
}
