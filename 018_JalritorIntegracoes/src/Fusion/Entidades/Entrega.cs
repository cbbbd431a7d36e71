/*
 * Order, invoice and delivery data for one order sent to Fusion, together with its customer and an
 * optional alternate delivery address.
 */
using System;

namespace Jalritor.Integracoes.Fusion.Entidades
{
    public class Entrega
    {
        #region "Propriedades"
        public int CodPedidos { get; set; }
        public long NumeroNota { get; set; }
        public long NumeroPedido { get; set; }
        public string SerieNota { get; set; }
        public int Carga { get; set; }
        public decimal Cubagem { get; set; }
        public decimal ValorTotal { get; set; }
        public decimal PesoTotalProdutos { get; set; }
        public int CodEmpresasPedido { get; set; }
        public int CodEmpresasExpedicao { get; set; }
        public int CodRotas { get; set; }
        public string Rota { get; set; }
        /// <summary>
        /// MontaJsonPedidosExpedicoes calls Replace on this value without a null check, so it must
        /// not be null. Backslashes and double quotes are removed before it is sent.
        /// </summary>
        public string Observacoes { get; set; }
        public int CodFuncionarios { get; set; }   
        /// <summary>
        /// Must be set, since every cliente field is read from it with no null check.
        /// </summary>
        public Cliente Cliente { get; set; }
        /// <summary>
        /// Must be set. Its address is sent as entrega_end_alt only when CodClientesEnderecos is
        /// greater than zero, and otherwise that field is null.
        /// </summary>
        public EntregaEnd EntregaEnd { get; set; }
        public DateTime? DataPedido { get; set; }
        public DateTime? DataEmissaoNF { get; set; }
        #endregion "Propriedades"
    }

    /// <summary>
    /// Alternate delivery address. A CodClientesEnderecos of zero or less means there is no such
    /// address.
    /// </summary>
    public class EntregaEnd
    {
        public string UF { get; set; }

        public string Cidade { get; set; }

        public string Bairro { get; set; }

        public string Endereco { get; set; }

        public string EnderecoNumero { get; set; }

        public string CEP { get; set; }

        public string PontoReferencia { get; set; }
        public int CodClientesEnderecos { get; set; }
        public int CodClientes { get; set; }
    }
}
