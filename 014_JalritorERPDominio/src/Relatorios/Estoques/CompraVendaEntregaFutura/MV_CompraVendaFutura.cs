/*
 * A plain serializable data row with no logic, holding each referenced record both as a code and
 * as the name the report prints, plus the invoice's number, date and value.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.CompraVendaEntregaFutura
{
    /// <summary>
    /// One original future-delivery invoice of the report.
    /// </summary>
    [System.Serializable]
    public class MV_CompraVendaFutura
    {
        public int CodNotas { get; set; }
        public int CodCliente { get; set; }
        public string Cliente { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public string NaturezaOperacao { get; set; }
        public long NumeroNota { get; set; }
        public DateTime Data { get; set; }
        public decimal Valor { get; set; }
    }
}
