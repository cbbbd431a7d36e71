/*
 * Holds what bank reconciliation needs for one account: bank number, OAuth and statement API URLs,
 * application key, account with digit, and a PIX-grouping flag.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades
{
    public class MV_BancoConciliacaoBancaria
    {
        public int NumeroBanco { get; set; }

        public string URLAPIOAuth { get; set; }

        public string URLAPIExtratoBancario { get; set; }

        public string DeveloperApplicationKey { get; set; }

        public string Conta { get; set; }

        public string DigitoConta { get; set; }

        public bool AgruparLancamentosPix { get; set; }
    }
}
