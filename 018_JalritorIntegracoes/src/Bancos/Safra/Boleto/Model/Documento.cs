/*
 * Document, discount and fine/interest parts of the request. Each AjustaCampos normalizes its
 * values in place after the builder fills them. Zero or unset values become null so they drop out
 * of the serialized JSON.
 */
using Evvavex.Util;
using System;

namespace Jalritor.Integracoes.Bancos.Safra.Boleto.Model
{
    public sealed class Documento
    {
        public string numero { get; set; }
        public string numeroCliente { get; set; }
        public int? diasDevolucao { get; set; }
        public string especie { get; set; }
        public string dataVencimento { get; set; }
        public decimal valor { get; set; }
        public int codigoMoeda { get; set; }
        public int? quantidadeDiasProtesto { get; set; }
        public decimal? valorAbatimento { get; set; }
        public Desconto desconto { get; set; }
        public Multa multa { get; set; }
        public Pagador pagador { get; set; }

        public void AjustaCampos()
        {
            numero = TextoHelper.Substring(TextoHelper.SomenteNumeros(numero), 0, 9);
            numeroCliente = TextoHelper.Substring(TextoHelper.SomenteNumeros(numeroCliente), 0, 10);
            // Goes through the "0.00" format and back, so 10.456 becomes 10.46; ToString and Parse
            // both use the current culture, so the round trip is consistent.
            valor = decimal.Parse(valor.ToString("0.00"));
            // Only a positive rebate is kept, at two decimals; null, zero or negative become null.
            valorAbatimento = valorAbatimento != null && valorAbatimento > 0 ? decimal.Parse(string.Format("{0:0.00}", valorAbatimento)) : (decimal?)null;
            // Zero days become null so the field is omitted.
            diasDevolucao = diasDevolucao == 0 ? null : diasDevolucao;
            quantidadeDiasProtesto = quantidadeDiasProtesto == 0 ? null : quantidadeDiasProtesto;
        }
    }

    public sealed class Desconto
    {
        public string data { get; set; }
        public decimal valor { get; set; }
        public string tipoDesconto { get; set; }

        public void AjustaCampos()
        {
            valor = decimal.Parse(valor.ToString("0.00"));
        }
    }

    public sealed class Multa
    {
        public string dataMulta { get; set; }
        public decimal? taxaJuros { get; set; }
        public string dataJuros { get; set; }
        public decimal? taxaMulta { get; set; }

        public void AjustaCampos()
        {
            // A date formatted from DateTime.MinValue ("0001-01-01") counts as unset and becomes
            // null.
            dataMulta = dataMulta == DateTime.MinValue.ToString("yyyy-MM-dd") ? null : dataMulta;
            dataJuros = dataJuros == DateTime.MinValue.ToString("yyyy-MM-dd") ? null : dataJuros;
            // Zero or negative rates become null; a null rate stays null because a lifted
            // comparison with null is false.
            taxaMulta = taxaMulta <= 0 ? null : taxaMulta;
            taxaJuros = taxaJuros <= 0 ? null : taxaJuros;
        }
    }

}
