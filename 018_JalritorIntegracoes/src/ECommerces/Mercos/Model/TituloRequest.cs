/*
 * Titulo body sent to Mercos: document number, amount, due and payment dates as text, customer id,
 * a PDF file field and the exclusion flag.
 */
namespace Jalritor.Integracoes.ECommerces.Mercos.Model
{
    internal class TituloRequest
    {
        public string numero_documento { get; set; }
        public decimal valor { get; set; }
        public string data_vencimento { get; set; }
        public string data_pagamento { get; set; }
        public string observacao { get; set; }
        public int cliente_id { get; set; }
        public string arquivo_pdf { get; set; }
        public bool excluido { get; set; }
    }
}
