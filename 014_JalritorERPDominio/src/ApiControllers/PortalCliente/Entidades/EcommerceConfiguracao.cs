/*
 * Settings record for the client portal store. It carries flags for stock, category mixing,
 * packaging quantity and grid control, an access token, and the codes of the entry order status
 * and price tables. It also holds a list of highlighted products typed from the e-commerce
 * highlights module.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Destaques.Entidades;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades
{
    class EcommerceConfiguracao
    {
        public bool NaoControlarEstoquePortalCliente { get; set; }
        public bool BloquearVendaCategoriasDiferentesPortalCliente { get; set; }
        public bool UtilizarControleQuantidadeEmbalagemPedidoPortalCliente { get; set; }
        public string TokenAcesso { get; set; }
        public int CodPedidosStatusEntrada { get; set; }
        public int CodTabelaPreco { get; set; }
        public int CodTabelaPrecoPromocao { get; set; }
        /// <summary>
        /// These three flags are nullable, unlike the plain bool flags, so readers must treat null
        /// apart from false.
        /// </summary>
        public bool? MostrarProdutosEstoqueMaiorZero { get; set; }
        public bool? UtilizarControleGradeProdutosPortalCliente { get; set; }
        public bool? MostrarEstoqueProdutosPortalCliente { get; set; }
        public bool IntegrarPedidosPreVendas { get; set; }
        public int IntegraCom { get; set; }
        public List<MV_EcommerceDestaques> ProdutosDestaques { get; set; }

    }
}
