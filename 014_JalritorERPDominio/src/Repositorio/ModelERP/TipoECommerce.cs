/*
 * Lists the e-commerce and marketplace integrations the ERP can be linked to. Each member pairs a
 * display label in its Description attribute with a ModulosHelper attribute naming the ModuloMenu
 * entry for that integration. Code that reads these attributes gets both the label and the module
 * from the member itself, so a new member needs both attributes to behave like the others.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using System.ComponentModel;
using AtualizacaoDataBase.Enumerados;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Numbering starts at 2, so the default value 0 of an unset field matches no named member.
    /// Stored integers depend on these exact values, so existing numbers must not be reused or
    /// shifted.
    /// </summary>
    public enum TipoECommerce
    {
        [Description("API")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloAPI)]
        API = 2,
        [Description("Nuvem Shop")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloNuvemShop)]
        NuvemShop = 3,
        [Description("Magento (BizCommerce/GetCommerce)")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloIntegracaoMagento)]
        Magento_2_0 = 4,
        [Description("Tray Commerce")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloIntegracaoTray)]
        TrayCommerce = 5,
        [Description("Loja Integrada")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloIntegracaoLojaIntegrada)]
        LojaIntegrada = 6,
        [Description("Dooca Commerce")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloIntegracaoDooca)]
        DoocaCommerce = 7,
        [Description("Portal Cliente ")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloIntegracaoPortalCliente)]
        PortalCliente = 8,
        [Description("MagaZord")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloMagazord)]
        MagaZord = 9,
        [Description("Mercado Livre")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloIntegracaoMercadoLivre)]
        MercadoLivre = 10,
        [Description("Anota Meu Pedido")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloIntegracaoAnotaMeuPedido)]
        AnotaMeuPedido = 11,
        [Description("Hub2b")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloIntegracaoHub2b)]
        Hub2b = 12,
        [Description("VNDA")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloIntegracaoVNDA)]
        VNDA = 13,
        [Description("Mercos")]
        [ModulosHelper(ModuloMenuEnum.ModuloMenu.ModuloIntegracaoMercos)]
        Mercos = 14
    }
}
