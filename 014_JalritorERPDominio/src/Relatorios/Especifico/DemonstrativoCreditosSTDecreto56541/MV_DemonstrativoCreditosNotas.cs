using System;

namespace Jalritor.ERP.Dominio.Relatorios.Especifico.DemonstrativoCreditosSTDecreto56541
{
    /// <summary>
    /// One purchase note item that covers part of a stocked product, as the statement's query
    /// returns it (ValorICM and ValorSubstituicaoTributaria per unit); the e-CAC layout's query
    /// adds the company's and the product's descriptions and the item number.
    /// </summary>
    public class MV_DemonstrativoCreditosNotas
    {
        public int CodEmpresas { get; set; }
        public string DescricaoEmpresa { get; set; }
        public string CpfCnpjEmpresa { get; set; }
        public string DescricaoProduto { get; set; }
        public string NCMProduto { get; set; }
        public int? NumeroItem { get; set; }
        public int CodProdutos { get; set; }
        public long NumeroNota { get; set; }
        public DateTime DataEmissao { get; set; }
        public string ChaveID { get; set; }
        public decimal Quantidade { get; set; }
        /// <summary>
        /// The part of the item's quantity still held in stock.
        /// </summary>
        public decimal QuantidadeUtilizada { get; set; }
        public decimal SomaQuantidade { get; set; }
        public decimal ValorICM { get; set; }
        public decimal ValorSubstituicaoTributaria { get; set; }
        public int CodNotasItens { get; set; }
        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public decimal ValorBaseCalculoUnitario { get; set; }

        /// <summary>
        /// The credit per unit: the purchase's own ICMS and its ICMS-ST.
        /// </summary>
        public decimal ValorCreditoUnitario
        {
            get { return ValorICM + ValorSubstituicaoTributaria; }
        }

        /// <summary>
        /// The credit of the quantity still in stock, rounded to cents. Example: 4 units used at
        /// 1.25 + 2.50 per unit give 15.00.
        /// </summary>
        public decimal ValorCredito
        {
            get { return Math.Round(ValorCreditoUnitario * QuantidadeUtilizada, 2); }
        }
    }
}
