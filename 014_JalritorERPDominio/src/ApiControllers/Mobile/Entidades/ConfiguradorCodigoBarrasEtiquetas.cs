using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// How a label's barcode is laid out (the positions of the product, reference, grid/lot and
    /// value digits), as the mobile app reads it to decode labels.
    /// </summary>
    public class ConfiguradorCodigoBarrasEtiquetas
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string DigitoInicialCodigoBarras { get; set; }
        public int? TamanhoCodigoBarras { get; set; }
        public int? DigitoInicialProduto { get; set; }
        public int? DigitoFinalProduto { get; set; }
        public int? DigitoInicialReferencia { get; set; }
        public int? DigitoFinalReferencia { get; set; }
        public int? DigitoInicialGradeLote { get; set; }
        public int? DigitoFinalGradeLote { get; set; }
        public int? DigitoInicialValor { get; set; }
        public int? DigitoFinalValor { get; set; }
        public int CodProdutosPrecosTipos { get; set; }
        public bool? ConverterGradeCodigoExterno { get; set; }
        public CodigoBarrasEtiquetasBuscaPor BuscaPor { get; set; }
    }
}
