/*
 * Carries one boleto between the caller and the PulsarPay integration: the client, title
 * references, amount, rebate, interest, fine and due date go in, and PulsarPay's number, hash, id,
 * link and digitable line come back.
 */
using System;

namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    public class Boleto
    {
        public Entidades.Cliente Cliente { get; set; }
        public string Hash { get; set; }
        public string CodFinanceiroTitulos { get; set; }
        public string NumeroFinanceiroTitulos { get; set; }
        public decimal Abatimento { get; set; }
        public decimal Juros { get; set; }
        public DateTime DataVencimento { get; set; }
        public decimal Multa { get; set; }
        public decimal Valor { get; set; }
        public int IDCarteira { get; set; }
        /// <summary>
        /// These PulsarPay fields have internal setters, so only code in this assembly can fill
        /// them and outside callers can only read them.
        /// </summary>
        public string NossoNumeroPulsarPay { get; internal set; }
        public string HashPIPulsarPay { get; internal set; }
        public string IDPulsarPay { get; internal set; }
        public string LinkBoletoPulsarPay { get; internal set; }
        public string LinhaDigitavelPulsarPay { get; internal set; }
        public string Mensagem { get; set; }
        public string CodigoBarras { get; set; }
    }
}
