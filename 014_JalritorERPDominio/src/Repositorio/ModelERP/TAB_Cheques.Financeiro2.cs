// Members of TAB_Cheques that the financial rules read (the customer's cheque balance SQL in
// Financeiro.cs and the cheque summary of the customers' financial position report), written
// from those users; the map leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Cheques
    {
        public int? CodClientes { get; set; }
        public int? CodEmpresas { get; set; }
        /// <summary>"R" a cheque received, "P" one issued.</summary>
        public string Tipo { get; set; }
        public DateTime? Vencimento { get; set; }
        public bool? Liquidado { get; set; }
    }
}
