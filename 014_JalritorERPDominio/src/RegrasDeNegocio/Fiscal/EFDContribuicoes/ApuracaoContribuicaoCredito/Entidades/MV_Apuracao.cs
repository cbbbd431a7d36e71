/*
 * Gathers everything one calculation produces: the gross revenue split, the lists of credit,
 * contribution, revenue and credit-control rows, and the single M200 and M600 summaries. The
 * constructor gives every list and both summaries an empty instance, so callers can add to them at
 * once. M350 is the exception and stays null until assigned.
 */
#region

using System.Collections.Generic;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_Apuracao
    {
        public MV_Apuracao()
        {
            M100 = new List<MV_M100>();
            M500 = new List<MV_M500>();
            _1100 = new List<MV_1100>();
            _1500 = new List<MV_1500>();
            M200 = new MV_M200();
            M600 = new MV_M600();
            M400 = new List<MV_M400>();
            M800 = new List<MV_M800>();
            _1300 = new List<MV_1300>();
            _1700 = new List<MV_1700>();

        }

        public decimal ReceitaBrutaNaoCumulativaTributadaMercadoInterno { get; set; }
        public decimal ReceitaBrutaNaoCumulativaNaoTributadaMercadoInterno { get; set; }
        public decimal ReceitaBrutaNaoCumulativaExportacao { get; set; }
        public decimal ReceitaBrutaCumulativa { get; set; }
        /// <summary>
        /// Set on its own; nothing here keeps it equal to the sum of the four revenue fields above.
        /// </summary>
        public decimal ReceitaBrutaTotal { get; set; }
        public List<MV_M100> M100 { get; set; }
        public List<MV_M500> M500 { get; set; }
        public MV_M200 M200 { get; set; }
        public MV_M600 M600 { get; set; }
        public List<MV_M400> M400 { get; set; }
        public List<MV_M800> M800 { get; set; }
        public List<MV_1100> _1100 { get; set; }
        public List<MV_1500> _1500 { get; set; }
        public List<MV_1300> _1300 { get; set; }
        public List<MV_1700> _1700 { get; set; }

        public MV_M350 M350 { get; set; }
    }
}
