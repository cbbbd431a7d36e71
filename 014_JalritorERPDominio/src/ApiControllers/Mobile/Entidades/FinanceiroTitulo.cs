/*
 * Internal record of a financial title: owner codes, number and sequence, dates, balance and a
 * Tipo text code.
 */
using System;
using Newtonsoft.Json;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    class FinanceiroTitulo
    {
        /// <summary>
        /// A const, so it is compiled into callers and is never serialized; it holds the Tipo value
        /// named TitulosReceber.
        /// </summary>
        public const string TitulosReceber = "R";
        public int Cod { get; set; }
        public int CodCliente { get; set; }
        public int CodFuncionario { get; set; }
        public int CodEmpresa { get; set; }
        public string Numero { get; set; }
        public int Sequencia { get; set; }
        public DateTime DataEmissao { get; set; }
        public DateTime DataVencimento { get; set; }
        public decimal Saldo { get; set; }
        public string Tipo { get; set; }
        public int CodNota { get; set; }
        public DateTime? DataCriacao { get; set; }
        public DateTime? DataAlteracao { get; set; }
        /// <summary>
        /// Newtonsoft leaves this out of JSON, so it stays usable in server code only.
        /// </summary>
        [JsonIgnore]
        public DateTime? DataPagamento { get; set; }
    }
}
