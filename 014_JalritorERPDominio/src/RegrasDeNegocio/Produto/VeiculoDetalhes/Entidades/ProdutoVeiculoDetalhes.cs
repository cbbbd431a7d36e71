/*
 * Input model that GravarProdutoVeiculoDetalhes.Gravar copies field by field into a
 * TAB_ProdutosVeiculosDetalhes entity, with Edit choosing between updating the row found by Cod
 * and inserting a new one.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.VeiculoDetalhes.Entidades
{
    public class ProdutoVeiculoDetalhes
    {
        public ProdutoVeiculoDetalhes() { }

        public int Cod { get; set; }

        public int? CodProdutosEstoque { get; set; }

        public int? CodUsuarios { get; set; }

        public string Chassi { get; set; }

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
        /// TipoVeiculo, CondicaoVeiculo and CodigoCorDenatran are passed as their ToString text to
        /// EnumHelper.RetornaEnum when saved.
        /// </summary>
        public int? TipoVeiculo { get; set; }

        public int? EspecieVeiculo { get; set; }

        public string CondicaoVIN { get; set; }

        public int? CondicaoVeiculo { get; set; }

        public string CodigoMarcaModelo { get; set; }

        public int? CodigoCorDenatran { get; set; }

        public int? CapacidadeMaximaLotacao { get; set; }

        // Edit
        public bool Edit { get; set; }
        /// <summary>
        /// CodEmpresas and CodProdutos are not copied onto the entity; Gravar passes them only to
        /// Validar, as 0 when null.
        /// </summary>
        public int? CodEmpresas { get; set; }
        public int? CodProdutos { get; set; }
    }
}
