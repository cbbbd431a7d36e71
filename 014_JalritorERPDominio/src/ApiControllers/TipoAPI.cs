/*
 * Enumerates API types numbered 1 to 27 with no gaps. Each has a Description label and, except
 * WebhookPix and WebhookAssinaturaEletronica, a ModulosHelper attribute naming one or more
 * ModuloMenu values. Attributes are metadata reachable only through reflection, so the enum
 * carries its display text and module links as data rather than logic. No member has value 0, so
 * default(TipoAPI) names no API type.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using System.ComponentModel;


namespace Jalritor.ERP.Dominio.ApiControllers
{
    /// <summary>
    /// Explicit numbers fix each member's integer. Renumbering or reusing one changes which member
    /// an existing integer converts to, since casts go by number, not by name.
    /// </summary>
    public enum TipoAPI
    {
        /// <summary>
        /// ModulosHelper here takes a single ModuloMenu value; other members pass several in one
        /// attribute.
        /// </summary>
        [Description("Mobile")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_de_APIs_Mobile)]
        Mobile = 1,
        [Description("Pedidos")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Pedidos)]
        Pedidos = 2,
        [Description("CRM")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_de_APIs_CRM)]
        CRM = 3,
        /// <summary>
        /// Description text can differ from the member name: Integracao_Sigi.ToString() gives
        /// "Integracao_Sigi", while its Description attribute holds "Integração Sigi", so display
        /// labels must be read from the attribute.
        /// </summary>
        [Description("Integração Sigi")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_de_APIs_Sigi)]
        Integracao_Sigi = 4,
        /// <summary>
        /// This member lists eleven ModuloMenu values in one ModulosHelper attribute; adding a
        /// module for it means appending another argument to that list.
        /// </summary>
        [Description("Integração ECommerce")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.API_eCommerce, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.API_Shopify, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Divisao_Comercial_Catalogo_Endereco_eCommerce, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Divisao_Comercial_Comprador_eCommerce, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Divisao_Comercial_Fornecedor_eCommerce, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Divisao_Comercial_Item_eCommerce, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Divisao_Comercial_PedidoCompra_eCommerce, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Divisao_Comercial_Pessoa_Cliente_CentroResultado_eCommerce, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Divisao_Comercial_Pessoa_Cliente_eCommerce, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Divisao_Comercial_Pessoa_ContasBancarias_Cliente_eCommerce, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Divisao_Comercial_Pessoa_ContasBancarias_Cliente_Tipo_eCommerce)]
        Integracao_ECommerce = 5,
        [Description("Portal do Cliente")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.API_PortalCliente)]
        PortalCliente = 6,
        [Description("Integração Auryn")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Auryn)]
        Integracao_Auryn = 7,
        [Description("Consulta Query SQL")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.API_Consulta_Query_SQL)]
        ConsultaQuerySQL = 8,
        /// <summary>
        /// Twelve ModuloMenu values are grouped under RotinasAutomaticas, the longest list in the
        /// enum, whose names span alerts, reports, mobile management and the customer portal.
        /// </summary>
        [Description("Rotinas Automáticas")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.AlertaClausulaLocal, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.API_IntegracaoAutenticar, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.API_IntegracaoConfigParamCertificados, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.API_Rotinas, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Divisao_Comercial_Pessoa_ALerts, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Divisao_Comercial_Pessoa_Lembrete_Controle_Visitas, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Divisao_Comercial_Pessoa_Lembrete_Tipo_Controle_Visitas, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.GerencialMobile, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.GerencialMobileCarteira, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.APIRelatorios, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_Chamadas_Suporte_Relatorios_Botoes, AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.FinanceiroPortalCliente)]
        RotinasAutomaticas = 9,
        [Description("PreVenda")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.PreVendaUtilizar)]
        PreVenda = 10,
        [Description("UniAgro")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_UniAgro)]
        UniAgro = 11,
        /// <summary>
        /// The Description "Produções (MRP)" includes parentheses that the identifier Producoes_MRP
        /// cannot hold.
        /// </summary>
        [Description("Produções (MRP)")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Producoes)]
        Producoes_MRP = 12,
        [Description("Integração Azure Devops")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoAzure_DevOps)]
        Integracao_Azure_Devops = 13,
        [Description("Ordens de Serviço")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.OrdensServicoMenu)]
        OrdensServicos = 14,
        [Description("Integração Corteva")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.API_IntegracaoCorteva)]
        Integracao_Corteva = 15,
        [Description("Integração Ihara")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.Integracao_IHARA)]
        Integracao_Ihara = 16,
        [Description("Integração Basf")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoBasfMenu)]
        Integracao_Basf = 17,
        /// <summary>
        /// WebhookPix and the next member carry only a Description, so a reflection lookup of
        /// ModulosHelper on either finds no attribute.
        /// </summary>
        [Description("Webhook Pix")]
        WebhookPix = 18,
        [Description("Webhook Assinatura Eletrônica")]
        WebhookAssinaturaEletronica = 19,
        [Description("Integração Syngenta")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoSyngentaMenu)]
        Integracao_Syngenta = 20,
        [Description("Integração Ralsarex")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoRalsarexMenu)]
        Integracao_Ralsarex = 21,
        [Description("Integração Whatsapp")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoWhatsappMenu)]
        Integracao_Whatsapp = 22,
        [Description("Integração UPL")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoUPLMenu)]
        Integracao_UPL = 23,
        [Description("Integração FMC")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoFMC)]
        Integracao_FMC = 24,
        /// <summary>
        /// The two Sumitomo Chemical members differ in Description only by the suffix after the
        /// dash, "Agrícola" versus "Pastagem".
        /// </summary>
        [Description("Integração Sumitomo Chemical - Agrícola")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoSumitomoChemicalAgricola)]
        Integracao_Sumitomo_Chemical_Agricola = 25,
        [Description("Integração Sumitomo Chemical - Pastagem")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoSumitomoChemicalAgricola)]
        Integracao_Sumitomo_Chemical_Pastagem = 26,
        /// <summary>
        /// APICadastros is the last member, at 27. The trailing comma lets a new member be appended
        /// with the next number, 28, without editing this line.
        /// </summary>
        [Description("API Cadastros")]
        [ModulosHelper(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.API_Cadastros)]
        APICadastros = 27,
    }
}
