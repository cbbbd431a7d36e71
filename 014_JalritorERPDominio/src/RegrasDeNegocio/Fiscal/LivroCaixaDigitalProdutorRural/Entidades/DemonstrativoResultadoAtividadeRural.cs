using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.LivroCaixaDigitalProdutorRural.Entidades
{
    /// <summary>
    /// A movement of the book (record Q100): a bank or cash entry of a property, with the balance
    /// after it.
    /// </summary>
    public class DemonstrativoResultadoAtividadeRural
    {
        public DateTime Data { get; set; }
        public int CodigoImovel { get; set; }
        public int CodigoConta { get; set; }
        public string Conta { get; set; }
        public string NumeroDocumento { get; set; }
        public byte? TipoDocumento { get; set; }
        public string DescricaoTipoDocumento { get; set; }
        public string Historico { get; set; }
        public string DocumentoParticipante { get; set; }
        /// <summary>
        /// 1: receipt of the rural activity; 2: expense.
        /// </summary>
        public byte TipoLancamento { get; set; }
        public decimal ValorEntrada { get; set; }
        public decimal ValorSaida { get; set; }
        public decimal SaldoFinal { get; set; }
    }
}
