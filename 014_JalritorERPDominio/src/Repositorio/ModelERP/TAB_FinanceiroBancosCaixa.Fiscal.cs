// Columns of TAB_FinanceiroBancosCaixa that the REINF rules read (the cash entry paying a note: its
// company, date, note, the title payment it settles, and whether it is an additional value of a title's
// settlement); the map leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroBancosCaixa
    {
        public int CodEmpresas { get; set; }
        public int? CodNotas { get; set; }
        public byte? ValorAdicionalBaixaTitulos { get; set; }
    }
}
