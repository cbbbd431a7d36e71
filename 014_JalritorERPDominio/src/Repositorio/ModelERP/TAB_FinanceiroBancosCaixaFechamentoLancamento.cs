/*
 * Entity for one entry within a cash closing, linked to its parent through a foreign key and a
 * navigation property.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public class TAB_FinanceiroBancosCaixaFechamentoLancamento
    {
        public int Cod { get; set; }
        public int CodFinanceiroBancosCaixaFechamento { get; set; }
        public bool TipoSangriaSuprimento { get; set; }
        public System.DateTime Data { get; set; }
        /// <summary>
        /// The time is kept as a string apart from the date, so callers must combine and check both
        /// themselves.
        /// </summary>
        public string Hora { get; set; }
        public decimal Valor { get; set; }
        public string Observacao { get; set; }
        /// <summary>
        /// Nullable, so null is a separate state from any byte value.
        /// </summary>
        public Nullable<byte> TipoLancamento { get; set; }
    
        public virtual TAB_FinanceiroBancosCaixaFechamento TAB_FinanceiroBancosCaixaFechamento { get; set; }
    }
}
