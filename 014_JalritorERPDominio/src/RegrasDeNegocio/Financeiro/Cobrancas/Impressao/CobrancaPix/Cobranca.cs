using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Impressao.CobrancaPix
{
    /// <summary>
    /// A Pix charge with a due date as its slip prints it: who owes it (name, CPF or CNPJ, address
    /// and phone), the installment, the amount and the copy-and-paste code the QR code carries.
    /// </summary>
    public class Cobranca
    {
        public int ID { get; set; }
        public string Parcela { get; set; }
        public decimal Valor { get; set; }
        public DateTime DataVencimento { get; set; }
        public string PixCopiaCola { get; set; }
        public string InformacoesAdicionais { get; set; }

        public string DevedorNome { get; set; }
        public string DevedorCPF { get; set; }
        public string DevedorCNPJ { get; set; }
        public string DevedorLogradouro { get; set; }
        public string DevedorCidade { get; set; }
        public string DevedorUF { get; set; }
        public string DevedorFone { get; set; }
    }
}
