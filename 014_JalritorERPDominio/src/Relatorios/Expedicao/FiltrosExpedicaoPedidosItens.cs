using System;
using System.Collections.Generic;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Expedicao
{
    /// <summary>
    /// Filter of the orders' items for expedition printout: the orders (required) and, when the
    /// printout comes from expeditions, the expeditions whose items are printed; Ordem sorts the
    /// lines (1 client and order, 2 order, 3 product) and Analitico keeps a line per order item
    /// (a synthetic printout in product order sums them per product). The texts describe the
    /// screen's filters for the printout's filter summary.
    /// </summary>
    public class FiltrosExpedicaoPedidosItens
    {
        public List<int> CodPedidos { get; set; } = new List<int>();
        public List<int> CodExpedicao { get; set; } = new List<int>();
        public int Ordem { get; set; } = 1;
        public bool Analitico { get; set; }
        public ConsultaOrigem ConsultaOrigem { get; set; } = ConsultaOrigem.Pedido;
        public ModoImpressao ModoImpressao { get; set; }

        public string Rota { get; set; }
        public List<string> Rotas { get; set; } = new List<string>();
        public string NumerosPedidos { get; set; }
        public string NumeroOrigem { get; set; }
        public string TipoPeriodo { get; set; }
        public DateTime? DataInicio { get; set; }
        public DateTime? DataFim { get; set; }
        public string Clientes { get; set; }
        public string ClientesInscricoes { get; set; }
        public string Canal { get; set; }
        public string Vendedores { get; set; }
        public string VendedoresAuxiliares { get; set; }
        public string Status { get; set; }
        public string Estado { get; set; }
        public string Cidades { get; set; }
        public string CodProdutos { get; set; }
        public string Grupos { get; set; }
        public string NaturezasOperacao { get; set; }
        public string Transportador { get; set; }
    }
}
