/*
 * Flat record that combines Entrega, Carga, Cliente and EntregaEnd fields in one row. Fields
 * ending in Cliente describe the customer's registered address, while fields ending in End
 * describe the alternate delivery address.
 */
using System;

namespace Jalritor.Integracoes.Fusion.Entidades
{
    public class PedidoExpedicaoConsulta
    {
        public int CodPedidos { get; set; }

        public long NumeroNota { get; set; }

        public long NumeroPedido { get; set; }

        public string SerieNota { get; set; }

        public int CodExpedicao { get; set; }

        public DateTime? DataSaidaExpedicao { get; set; }

        public DateTime? DataExpedicao { get; set; }

        public int CodRotas { get; set; }

        public string Rota { get; set; }

        public int CodClientes { get; set; }

        public string NomeFantasiaCliente { get; set; }

        /// <summary>
        /// A plain string here, while Entrega holds the customer as a Cliente object.
        /// NomeFantasiaCliente is the separate field for the trade name.
        /// </summary>
        public string Cliente { get; set; }

        public DateTime? DataCadastroCliente { get; set; }

        public string EnderecoCliente { get; set; }

        public string BairroCliente { get; set; }

        public string EnderecoNumeroCliente { get; set; }

        public string CEPCliente { get; set; }

        public string PontoReferenciaCliente { get; set; }

        public string UFCliente { get; set; }

        public string CidadeCliente { get; set; }

        /// <summary>
        /// Email and Telefone are single strings here, while Cliente keeps them as lists.
        /// </summary>
        public string Email { get; set; }

        public string Telefone { get; set; }

        public string CPFCNPJCliente { get; set; }

        public int CodFuncionarios { get; set; }

        public DateTime? DataPedido { get; set; }

        public int CodEmpresasPedido { get; set; }

        public int CodEmpresasExpedicao { get; set; }

        public decimal Cubagem { get; set; }

        public decimal PesoTotalProdutos { get; set; }

        public decimal ValorTotal { get; set; }

        /// <summary>
        /// This block, running through PontoReferenciaEnd, matches the fields of EntregaEnd.
        /// CodClientesEnderecos is the field that decides whether an alternate address exists.
        /// </summary>
        public string UFEnd { get; set; }

        public string CidadeEnd { get; set; }

        public int CodClientesEnderecos { get; set; }

        public string BairroEnd { get; set; }

        public string EnderecoEnd { get; set; }

        public string EnderecoNumeroEnd { get; set; }

        public string CEPEnd { get; set; }

        public string PontoReferenciaEnd { get; set; }

        /// <summary>
        /// The delivery notes, which correspond to Entrega.Observacoes.
        /// </summary>
        public string ObservacoesEntrega { get; set; }
        public DateTime? DataEmissaoNF { get; set; }
    }
}
