/*
 * Carries the inputs for the payment remittance PDF: the company code used for the logo, the bank
 * text passed as a report parameter, and the rows to print.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.ModelView;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao
{
    public class FiltrosRemessaPagamento
    {
        public Int32 CodEmpresas { get; set; }
        public String Banco { get; set; }
        public List<MV_RemessaPagamento> RemessaPagamentos { get; set; }
    }
}
