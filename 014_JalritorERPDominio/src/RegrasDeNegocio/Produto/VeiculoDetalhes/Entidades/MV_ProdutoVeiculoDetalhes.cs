/*
 * Holds one vehicle-detail row as it is read back for a product, keyed by company and product,
 * with stock fields such as Lote and TipoEstoque that the input model does not have.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.VeiculoDetalhes.Entidades
{
    public class MV_ProdutoVeiculoDetalhes
    {
        public int Cod { get; set; }
        public int CodProdutosEstoque { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public string Lote { get; set; }
        public string Chassi { get; set; }
        public byte? TipoEstoque { get; set; }
        public int? CodigoCor { get; set; }
        public string DescricaoCor { get; set; }
        public string Potencia { get; set; }
        public int? Cilindradas { get; set; }
        public string NumeroSerie { get; set; }
        public int? TipoCombustivel { get; set; }
        public string NumeroMotor { get; set; }
        public decimal? CapacidadeMaximaTracao { get; set; }
        public int? DistanciaEntreEixos { get; set; }
        public int? AnoModelo { get; set; }
        public int? AnoFabricacao { get; set; }
        public string TipoPintura { get; set; }
        /// <summary>
        /// TipoVeiculo, CondicaoVeiculo and CodigoCorDenatran use the nullable ModelERP enums here,
        /// while ProdutoVeiculoDetalhes keeps the same fields as int?, so reading them from the
        /// entity needs no conversion.
        /// </summary>
        public TipoVeiculoDetalhes? TipoVeiculo { get; set; }
        public int? EspecieVeiculo { get; set; }
        public string CondicaoVIN { get; set; }
        public CondicaoVeiculoDetalhe? CondicaoVeiculo { get; set; }
        public string CodigoMarcaModelo { get; set; }
        public CodigoCorDenatran? CodigoCorDenatran { get; set; }
        public int? CapacidadeMaximaLotacao { get; set; }
    }
}
