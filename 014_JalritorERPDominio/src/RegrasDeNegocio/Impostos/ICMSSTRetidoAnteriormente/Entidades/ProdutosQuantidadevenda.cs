/*
 * Pairs a product key with a net quantity sold, both plain properties.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.ICMSSTRetidoAnteriormente.Entidades
{
    public class ProdutosQuantidadevenda
    {
        public int Produto { get; set; }
        public decimal QuantidadeLiquida { get; set; }
    }
}
