namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// Kinds of a product barcode (TAB_ProdutosCodigoBarra.Tipo) the app reads.
    /// </summary>
    public static class CodigoBarra
    {
        public static class Tipos
        {
            /// <summary>The product's own barcode (the kind every barcode got when the column came in).</summary>
            public const byte Produto = 0;
            /// <summary>The barcode of a grid variant of the product (CodProdutosGradeTipo).</summary>
            public const byte ProdutoGradeTipo = 1;
        }
    }
}
