/*
 * Row for a product in a comex process. It carries a `Marcado` selection flag, product codes,
 * quantity, balance, unit and total values, NCM, ICMS, IPI and import tax rates, CST, weights,
 * order number and container data.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.Produtos.Entidades
{
    public class MV_Produtos
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public bool Marcado { get; set; }
        public string Produto { get; set; }
        public decimal Quantidade { get; set; }
        public decimal ValorTotal { get; set; }
        public string NCM { get; set; }
        public decimal Saldo { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal ValorUnitarioOriginal { get; set; }
        //Dados fiscais
        public decimal PercentualAliquotaICMS { get; set; }
        public decimal PercentualAliquotaIPI { get; set; }
        public decimal PercentualAliquotaImpostoImportacao { get; set; }
        public string CST { get; set; }
        public decimal PesoTotal { get; set; }
        /// <summary>
        /// `Peso` and `PesoTotal` are separate fields and nothing here derives one from the other,
        /// so whoever fills them keeps them consistent.
        /// </summary>
        public decimal Peso { get; set; }
        public string NumeroPedido { get; set; }
        public decimal QuantidadeContainer { get; set; }
        /// <summary>
        /// `Container` is a boolean flag; the container quantity is held separately in
        /// `QuantidadeContainer`.
        /// </summary>
        public bool Container { get; set; }
    }
}
