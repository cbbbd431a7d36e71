namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A product's dosage for a crop and kind of pesticide application, as the mobile app reads it
    /// (0 where the record names none).
    /// </summary>
    public class ProdutoDosagem
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public int CodCulturas { get; set; }
        public int CodTiposAplicacaoAgrotoxicos { get; set; }
    }
}
