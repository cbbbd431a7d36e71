using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.CompraVendaEntregaFutura
{
    /// <summary>
    /// A note referenced by an original future-delivery invoice (its deliveries and returns); the
    /// value of a return is negative.
    /// </summary>
    [System.Serializable]
    public class MV_CompraVendaFuturaRemessa
    {
        public int CodNotasOrigem { get; set; }
        public int CodNotas { get; set; }
        public long NumeroNota { get; set; }
        public DateTime Data { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public string NaturezaOperacao { get; set; }
        public int CodProduto { get; set; }
        public string Produto { get; set; }
        public decimal Quantidade { get; set; }
        public decimal Valor { get; set; }
    }
}
