using System.ComponentModel;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    /// <summary>
    /// Store and delivery platforms an integration talks to. The values 2 to 14 are the ones the ERP stores for its e-commerce settings; the delivery platforms follow them.
    /// </summary>
    public enum TipoECommerce
    {
        [Description("API")]
        API = 2,
        [Description("Nuvem Shop")]
        NuvemShop = 3,
        [Description("Magento (BizCommerce/GetCommerce)")]
        Magento_2_0 = 4,
        [Description("Tray Commerce")]
        TrayCommerce = 5,
        [Description("Loja Integrada")]
        LojaIntegrada = 6,
        [Description("Dooca Commerce")]
        DoocaCommerce = 7,
        [Description("Portal Cliente")]
        PortalCliente = 8,
        [Description("MagaZord")]
        MagaZord = 9,
        [Description("Mercado Livre")]
        MercadoLivre = 10,
        [Description("Anota Meu Pedido")]
        AnotaMeuPedido = 11,
        [Description("Hub2b")]
        Hub2b = 12,
        [Description("VNDA")]
        VNDA = 13,
        [Description("Mercos")]
        Mercos = 14,
        [Description("iFood")]
        iFood = 15,
        [Description("Delivery Much")]
        DeliveryMuch = 16,
        [Description("Anota Aí")]
        AnotaAi = 17,
        // Stores that fetch the product images by their URL, which the product integration names;
        // no store type of the ERP's settings (ModelERP.TipoECommerce) maps to them.
        [Description("WebPorta")]
        WebPorta = 18,
        [Description("Dallazo Shop")]
        DallazoShop = 19,
        [Description("VHSys")]
        VHSys = 20,
        [Description("Dallazo Shop Hstore B2B WebPorta")]
        DallazoShopHstoreB2BWebPorta = 21,
        [Description("WebEnvios")]
        WebEnvios = 22
    }
}
