/*
 * JSON shapes for PulsarPay boleto calls. Boletos nests a boleto, a credit and a carnê section,
 * and its constructor creates all three, so a fresh instance serializes with nested objects rather
 * than nulls. Amounts, dates and ids are strings, so callers must format them before assigning.
 * CancelarBoleto carries the id to cancel, and CancelarBoletoResponse wraps the returned id, nosso
 * número and message inside data.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    internal class Boletos
    {
        public Boletos()
        {
            this.boleto = new Boleto();
            this.credito = new Credito();
            this.carne = new Carne();
        }
        public string desconto_todas_parcelas { get; set; }
        public string hash_boleto { get; set; }
        public Boleto boleto { get; set; }
        public Credito credito { get; set; }
        public Carne carne { get; set; }
    }

    internal class Boleto
    {
        public string desconto { get; set; }
        public string desconto_descricao { get; set; }
        public string juros { get; set; }
        public string vencimento { get; set; }
        public string multa { get; set; }
        public string cliente_id { get; set; }
        public string descricao { get; set; }
        public string valor_total { get; set; }
        public string instrucao { get; set; }
        public string controle_externo { get; set; }
    }

    internal class Credito
    {
        public string carteira_id { get; set; }
        public string descricao { get; set; }
        public string retencao { get; set; }
    }

    internal class Carne
    {
        public string parcelas { get; set; }
    }

    internal class CancelarBoleto
    {
        public int boleto_id { get; set; }
    }

    internal class CancelarBoletoResponse
    {
        public Data data { get; set; }
    }

    internal class Data
    {
        public int boleto_id { get; set; }
        public string nosso_numero { get; set; }
        public string mensagem { get; set; }
    }
}
