/*
 * Holds a plain record with Numero, quantity, unit value, dates and a client key. It is tied to a
 * contract only through the nullable CodContratosGraos int and has no navigation property.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_ContratosGraosFaturar
    {
        public int Cod { get; set; }
        public Nullable<int> CodContratosGraos { get; set; }
        public string Numero { get; set; }
        public Nullable<decimal> Quantidade { get; set; }
        public Nullable<decimal> ValorUnitario { get; set; }
        public Nullable<System.DateTime> Data { get; set; }
        public Nullable<System.DateTime> DataVencimento { get; set; }
        public Nullable<int> CodClientes { get; set; }
    }
}
