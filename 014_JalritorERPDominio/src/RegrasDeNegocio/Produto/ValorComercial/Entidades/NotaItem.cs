/*
 * Carries one note line into the commercial value update, together with the stock level before the
 * entry.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.ValorComercial.Entidades
{
    public class NotaItem
    {
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public decimal ValorComercial { get; set; }
        public decimal OutrosValoresComerciais { get; set; }
        public decimal QuantidadeEntrada { get; set; }
        public decimal EstoqueAnterior { get; set; }
        /// <summary>
        /// Stock after this entry: 60 before plus 40 entering gives 100. It is the divisor of the
        /// moving average.
        /// </summary>
        internal decimal EstoqueAtual { get => EstoqueAnterior + QuantidadeEntrada; }
        public DateTime DataEmissao { get; set; }
        public int CodNotas { get; set; }
        public int CodNotasItens { get; set; }
        public int CodNotasItensTransferencia { get; set; }
        public long NumeroNota { get; set; }
    }
}
