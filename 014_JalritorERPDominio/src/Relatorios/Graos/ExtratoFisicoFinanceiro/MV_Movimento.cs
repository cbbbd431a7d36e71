/*
 * Carries one movement row as plain settable values, with no logic or validation of its own.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoFisicoFinanceiro {
    /// <summary>
    /// Formatter-based serialization stores every backing field, including the internal Ordenacao
    /// one, so that property's type must be serializable too.
    /// </summary>
    [Serializable]
    public class MV_Movimento {
        public System.Int32 CodClientes { get; set; }
        /// <summary>
        /// Both dates are nullable, so readers must handle rows without a date.
        /// </summary>
        public System.DateTime? Data { get; set; }
        public System.DateTime? DataVencimento { get; set; }
        public System.String Documento { get; set; }
        public System.String Historico { get; set; }
        public System.Int32 CodNaturezaOperacao { get; set; }
        public System.Decimal Quantidade { get; set; }
        public System.Decimal SaldoEntregar { get; set; }
        public System.Decimal SaldoFixar { get; set; }
        public System.String Safra { get; set; }
        public bool Entrega { get; set; }
        public bool Fixar { get; set; }
        public bool Fixacao { get; set; }
        public bool Devolucao { get; set; }
        public System.String TipoMovimento { get; set; }
        /// <summary>
        /// Nothing here keeps ValorTotal equal to Quantidade times ValorUnitario; each value is set
        /// independently.
        /// </summary>
        public System.Decimal ValorUnitario { get; set; }
        public System.Decimal ValorTotal { get; set; }
        public System.Decimal ValorFinanceiro { get; set; }
        public System.Decimal SaldoFinanceiro { get; set; }
        public System.Int32 OrdenacaoContratos { get; set; }

        /// <summary>
        /// Unlike every other member, this is visible only inside its own assembly.
        /// </summary>
        internal Ordenacao Ordenacao { get; set; }
    }
}
