/*
 * One group of payments to an individual under a single nature of income, with free-text notes and
 * a list of taxable-event entries that starts empty.
 */
using System.Collections.Generic;

namespace Jalritor.EFDReinf.Entidade
{
    public class BeneficiarioPessoaFisicaPagamentos
    {
        public BeneficiarioPessoaFisicaPagamentos()
        {
            PagamentosFatoGerador = new List<BeneficiarioPessoaFisicaPagamentosFatoGerador>();
        }
        public string NaturezaRendimento { get; set; }
        public string Observacoes { get; set; }
        public List<BeneficiarioPessoaFisicaPagamentosFatoGerador> PagamentosFatoGerador { get; set; }
    }
}
