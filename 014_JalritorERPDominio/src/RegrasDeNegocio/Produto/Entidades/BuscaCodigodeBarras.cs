/*
 * Holds the input for a barcode lookup: how to search, the barcode, reference and LoteGrade text,
 * the barcode value, an optional unit price, a quantity and an optional price-type code.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades
{
    public class BuscaCodigodeBarras
    {

        public CodigoBarrasEtiquetasBuscaPor BuscarPor { get; set; }

        public string CodigoBarra { get; set; }

        public string Referencia { get; set; }

        public string LoteGrade { get; set; }

        public decimal ValorCodigoBarra { get; set; }

        public decimal? ValorUnitario { get; set; }

        public decimal QuantidadeProduto { get; set; }

        public int? CodProdutosPrecosTipos { get; set; }
    }
}
