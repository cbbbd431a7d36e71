using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Especifico.DemonstrativoCreditosSTDecreto56541
{
    /// <summary>
    /// One stocked product of the statement with the credit its purchase notes give.
    /// </summary>
    public class MV_DemonstrativoCreditos
    {
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public decimal Aliquota { get; set; }
        public string CST { get; set; }
        public string NCM { get; set; }
        public decimal QuantidadeEstoque { get; set; }
        public decimal CustoMedio { get; set; }
        public decimal ValorCreditoTotal { get; set; }
        public decimal ValorCreditoUnitario { get; set; }
        public decimal ValorBaseCalculoUnitario { get; set; }
        public string DescricaoCredito { get; set; }
        /// <summary>
        /// The row's background colour in the report.
        /// </summary>
        public string CorLinha { get; set; }
        public List<MV_DemonstrativoCreditosNotas> Notas { get; set; }

        public MV_DemonstrativoCreditos()
        {
            DescricaoCredito = string.Empty;
            CorLinha = "#ffffff";
            Notas = new List<MV_DemonstrativoCreditosNotas>();
        }
    }
}
