using System;

namespace Jalritor.ERP.Dominio.Relatorios.OrdemEntrega
{
    /// <summary>
    /// A payment of the delivery order: its form, value and date, and for a boleto its bar code
    /// (CB) and the code's image (CBIMG, a base64 PNG).
    /// </summary>
    public class MV_OrdemEntregaPagamento
    {
        public int Cod { get; set; }
        public int CodNotas { get; set; }
        public decimal? Valor { get; set; }
        public DateTime? Data { get; set; }
        public string FormaPagamento { get; set; }
        public string CB { get; set; }
        public string CBIMG { get; set; }
    }
}
