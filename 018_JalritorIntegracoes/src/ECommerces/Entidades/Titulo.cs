/*
 * A receivable title: local keys, number, value, notes, payment and scheduled dates, remote title
 * and customer codes, an attached file in ArquivoBase64, and sync state in Excluir and
 * MensagemErro. Both dates are nullable, so either one can be absent.
 */
using Newtonsoft.Json;
using System;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class Titulo
    {
        //Titulos a Receber
        public int CodFinanceiroTitulos { get; set; }
        public int CodFinanceiroTitulosECommerce { get; set; }
        public string Numero { get; set; }
        public Decimal Valor { get; set; }
        public string Observacoes { get; set; }
        public DateTime? DataPagamento { get; set; }
        public DateTime? DataProgramacao { get; set; }
        public string CodigoTituloIntegracao { get; set; }
        public string CodigoClienteIntegracao { get; set; }
        public string ArquivoBase64 { get; set; }
        public bool Excluir { get; set; }
        public string MensagemErro { get; set; }

    }
}
