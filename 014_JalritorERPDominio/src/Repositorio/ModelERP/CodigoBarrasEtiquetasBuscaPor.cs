namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Como o código de barras do produto será impresso na etiqueta do produto
    /// </summary>
    public enum CodigoBarrasEtiquetasBuscaPor
    {
        /// <summary>
        /// Chooses which value is encoded in the label barcode; zero is the product code.
        /// </summary>
        CodigoProduto = 0,
        Referencia = 1

    }
}
