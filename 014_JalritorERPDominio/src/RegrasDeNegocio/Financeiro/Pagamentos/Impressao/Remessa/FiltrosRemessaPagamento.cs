/*
 * Holds the inputs for the payment remittance report built by RemessaPagamento. RemessaPagamentos
 * has no default, so callers assign it before generating.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Remessa.ModelView;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Remessa
{
    public class FiltrosRemessaPagamento
    {
        public int CodEmpresas { get; set; }
        public string Banco { get; set; }
        public List<MV_RemessaPagamento> RemessaPagamentos { get; set; }
    }
}
