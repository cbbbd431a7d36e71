/*
 * Flat row for the PIX charge report: issuing company name, CNPJ, address, phone and e-mail;
 * amount, due date and installment; charge id, debtor data and notes; and the QR code and bank
 * logo as text.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Impressao.CobrancaPix.ModelView
{
    public class MV_CobrancaPix
    {
        public string NomeEmpresa { get; set; }
        public string CNPJEmpresa { get; set; }
        public string EnderecoEmpresa { get; set; }
        public string FoneEmpresa { get; set; }
        public string EmailEmpresa { get; set; }

        public decimal TotalPagar { get; set; }
        public DateTime DataVencimento { get; set; }
        public string Parcela { get; set; } 

        public int Identificador { get; set; }
        public string NomeDevedor { get; set; }
        public string CpfCnpjDevedor { get; set; }
        public string EnderecoDevedor { get; set; }
        public string FoneDevedor { get; set; }
        public string Observacoes { get; set; }
        public string QRCodePix { get; set; }
        public string LogoBanco { get; set; }
    }
}
