/*
 * One group of payments to a legal entity under a single nature of income, with notes and a list
 * of taxable-event entries that starts empty.
 */
using System.Collections.Generic;

namespace Jalritor.EFDReinf.Entidade
{
    public class BeneficiarioPessoaJuridicaPagamentos
    {
        public BeneficiarioPessoaJuridicaPagamentos()
        {
            PagamentosFatoGerador = new List<BeneficiarioPessoaJuridicaPagamentosFatoGerador>();
        }

        public string NaturezaRendimento { get; set; }
        public string Observacoes { get; set; }
        public List<BeneficiarioPessoaJuridicaPagamentosFatoGerador> PagamentosFatoGerador { get; set; }
    }
}
