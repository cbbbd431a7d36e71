/*
 * Carries the data one cancellation needs: amount, card NSU, date, time and acquirer network.
 * Every argument is stored as given except the date, which is passed through the Evvavex.Util
 * Data() extension before it is kept.
 */
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades
{
    class TransacaoCancelamento
    {
        public TransacaoCancelamento(decimal valor, string nsuCartao, string data, string hora, string redeAdquirente)
        {
            this.Valor = valor;
            this.NSUCartao = nsuCartao;
            this.Data = data.Data();
            this.Hora = hora;
            this.RedeAdquirente = redeAdquirente;
        }

        public decimal Valor { get; set; }
        public string NSUCartao { get; set; }
        public string Data { get; set; }
        public string Hora { get; set; }
        public string RedeAdquirente { get; set; }
    }
}
