using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendedores
{
    /// <summary>
    /// Enumerador do tipo de custo
    /// </summary>
    public enum TipoCusto
    {
        /// <summary>
        /// Cost basis used in the salesperson report, taken from the invoice.
        /// </summary>
        [Description("Custo Médio Nota")]
        CustoMedioNota = 1,
        [Description("Valor Médio Comercial Nota")]
        ValorMedioComercialNota = 2
    }
}
