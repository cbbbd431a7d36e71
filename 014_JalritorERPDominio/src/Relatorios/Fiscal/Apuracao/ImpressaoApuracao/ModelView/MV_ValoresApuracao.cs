/*
 * Defines the view models that carry assessment values for printing: debit and credit totals,
 * balances carried to the next month, adjustments, a summary per CFOP and DIFAL debits per
 * destination state. Apart from one constructor, the only logic is MV_ResumoCFOP.Tipo, which works
 * out the direction from the first character of CFOP.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.Apuracao.ImpressaoApuracao.ModelView
{
    public class MV_DebitosDifal
    {
        public string UFDestino { get; set; }
        public decimal ValorDestino { get; set; }
    }

    public class MV_ResumoCFOP
    {
        public string CFOP { get; set; }
        public string TipoImposto { get; set; }
        public decimal ValorContabil { get; set; }
        public decimal BaseCalculo { get; set; }
        public decimal ValorImposto { get; set; }
        public decimal ValorIsentas { get; set; }
        public decimal ValorOutras { get; set; }

        public TipoOperacao Tipo
        {
            get
            {
                // Each test compares the one-character prefix, so a CFOP starting with 1, 2 or 3
                // is Entrada and any other is Saida. For example, "1102" gives Entrada and "5102"
                // gives Saida. A null CFOP throws, and an empty one makes Substring throw
                // ArgumentOutOfRangeException.
                if (CFOP.Substring(0, 1).Contains("1") ||
                    CFOP.Substring(0, 1).Contains("2") ||
                    CFOP.Substring(0, 1).Contains("3"))
                    return TipoOperacao.Entrada;
                else return TipoOperacao.Saida;
            }
        }
    }

    public class MV_Ajustes
    {
        public string Codigo { get; set; }
        public string Descricao { get; set; }
        public decimal Valor { get; set; }
        public TipoAjusteApuracao TipoAjusteApuracao { get; set; }
    }

    public class MV_ValoresApuracao
    {
        public MV_ValoresApuracao() 
        {
            // Only this list is created up front, so DIFAL entries can be added at once, while
            // Ajustes and ResumoCFOP stay null until assigned.
            DebitoDifal = new List<MV_DebitosDifal>();
        }

        public decimal ValorDebitoSaidas { get; set; }
        public decimal ValorSaldoDevedorAnterior { get; set; }
        public decimal ValorTotalDebitos { get; set; }

        public decimal ValorCreditoEntradas { get; set; }
        public decimal ValorSaldoCredorAnterior { get; set; }
        public decimal ValorSubTotalCreditos { get; set; }
        public decimal ValorTotalCreditos { get; set; }

        public decimal ValorSaldoDevedor { get; set; }
        public decimal ValorImpostoRecolher { get; set; }

        public decimal ValorSaldoCredorTransportarMesSeguinte { get; set; }
        public decimal ValorSaldoDevedorTransportarMesSeguinte { get; set; }

        public decimal ValorRecolhidoRecolherExtraApuracao { get; set; }

        public decimal ValorDebitoDifal { get; set; }


        public List<MV_Ajustes> Ajustes { get; set; }
        public List<MV_ResumoCFOP> ResumoCFOP { get; set; }
        public List<MV_DebitosDifal> DebitoDifal { get; set; }
    }
}
