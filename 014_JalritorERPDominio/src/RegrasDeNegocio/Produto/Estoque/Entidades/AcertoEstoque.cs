/*
 * Carries the data for one stock adjustment request. The constructor sets defaults: the current
 * local time, the adjustment type, the stock type, empty strings for lot, serial and reason, cost
 * updates on, and the blocking check and seed-disposal flag off. Callers fill in product, company,
 * quantity and costs themselves.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public class AcertoEstoque
    {
        public AcertoEstoque()
        {
            // DateTime.Now is local time taken when the object is built, not when the adjustment
            // is applied.
            Data = DateTime.Now;
            Tipo = TipoAcertoEstoque.Acerto;
            // The TipoEstoque enum is stored as a byte, so readers must cast it back to compare.
            TipoEstoque = (byte)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque;
            LocalEstoque = null;
            // Lote and NumeroSerie start as empty strings rather than null.
            Lote = string.Empty;
            NumeroSerie = string.Empty;
            CodClientes = 0;
            AtualizaCustos = true;
            MotivoAcerto = string.Empty;
            // Starts at -1 rather than 0, while its date stays null.
            CustoBaseAVista = decimal.MinusOne;
            DataCustoBaseAVista = null;
            DataAquisicao = null;
            // Off by default, so the blocking check happens only when a caller sets this to true.
            validarBloqueioAcertoEstoque = false;
            DescarteProducaoSemente = false;
        }

        /// <summary>
        /// Properties the constructor does not set keep the type defaults: 0 for ints and decimals,
        /// null for DataFabricacao and DataValidade.
        /// </summary>
        public int CodProdutos { get; set; }
        public int CodEmpresas { get; set; }
        public DateTime Data { get; set; }
        public TipoAcertoEstoque Tipo { get; set; }
        public byte TipoEstoque { get; set; }
        public decimal Quantidade { get; set; }
        public decimal EstoqueMinimo { get; set; }
        public decimal EstoqueMaximo { get; set; }
        public string Lote { get; set; }
        public string NumeroSerie { get; set; }
        public bool AtualizaCustos { get; set; }
        public decimal Custo { get; set; }
        public decimal CustoMedio { get; set; }
        public int CodClientes { get; set; }
        public int CodNotas { get; set; }
        public long NumeroNota { get; set; }
        public decimal CustoCotacaoBruto { get; set; }
        public decimal CustoCotacaoIPI { get; set; }
        public decimal CustoCotacaoICMS { get; set; }
        public decimal CustoCotacaoFrete { get; set; }
        public decimal CustoCotacaoLiquido { get; set; }
        public decimal CustoCotacaoVariacao { get; set; }
        public string LocalEstoque { get; set; }
        public string MotivoAcerto { get; set; }
        public bool validarBloqueioAcertoEstoque { get; set; }
        public decimal CustoBaseAVista { get; set; }
        public DateTime? DataCustoBaseAVista { get; set; }
        public int CodDepositos { get; set; }
        public int CodPacking { get; set; }
        public int CodProducoesSementes { get; set; }
        public DateTime? DataAquisicao { get; set; }
        public int CodProducoes { get; set; }
        public int CodProducoesCoprodutosSubprodutos { get; set; }
        public int CodProducao { get; set; }
        public int CodAgroAtividades { get; set; }
        public bool DescarteProducaoSemente { get; set; }
        public DateTime? DataFabricacao { get; set; }
        public DateTime? DataValidade { get; set; }
    }
}
