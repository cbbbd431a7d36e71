/*
 * Holds the values of one contribution-calculation record together with its child records: an
 * optional single MV_M611 and two lists of MV_M615 and MV_M620 entries. The constructor creates
 * both lists empty so callers can append children straight away, while M611 stays null until
 * someone assigns it. All amounts are plain decimals with no validation or calculation of their
 * own, so totals and adjusted bases must be worked out by the code that fills the object.
 */
using Evvavex.Util;
using System.Collections.Generic;
using System.Diagnostics;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M610
    {
        public MV_M610()
        {
            M615 = new List<MV_M615>();
            M620 = new List<MV_M620>();
        }

        public decimal VL_CONT_PER { get; set; }
        public decimal VALOR_EX_ESPECIFICO { get; set; }
        public decimal VALOR_EX_GERAL { get; set; }
        public MV_M611 M611 { get; set; }

        #region Campos

        private string _codigoContribuicao;

        /// <summary>
        /// The setter keeps the raw text, and the getter normalises it on each read: a non-empty
        /// value goes through ConversorHelper.Int and is printed with at least two digits, so a
        /// value the helper reads as 5 comes back as "05" while 123 stays "123"; null or empty is
        /// returned as stored.
        /// </summary>
        public string CodigoContribuicao
        {
            get
            {
                if (!string.IsNullOrEmpty(_codigoContribuicao))
                    return ConversorHelper.Int(_codigoContribuicao).ToString("00");
                else return _codigoContribuicao;
            }
            set { _codigoContribuicao = value; }
        }



        public decimal VL_REC_BRT { get; set; }
        public decimal VL_BC_CONT { get; set; }

        /// <summary>
        /// pxj, pxk and pxl are hidden from the debugger's variable windows, so inspect
        /// VL_AJUS_ACRES_BC_COFINS, VL_AJUS_REDUC_BC_COFINS and VL_BC_CONT_AJUS instead; each
        /// starts at zero.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal pxj = 0;
        public decimal VL_AJUS_ACRES_BC_COFINS { get => pxj; set => pxj = value; }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal pxk = 0;
        public decimal VL_AJUS_REDUC_BC_COFINS { get => pxk; set => pxk = value; }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal pxl = 0;
        public decimal VL_BC_CONT_AJUS { get => pxl; set => pxl = value; }
        public decimal ALIQ_COFINS { get; set; }
        public decimal QUANT_BC_COFINS { get; set; }
        public decimal ALIQ_COFINS_QUANT { get; set; }
        public decimal VL_CONT_APUR { get; set; }
        public decimal VL_AJUS_ACRES { get; set; }
        public decimal VL_AJUS_REDUC { get; set; }
        public decimal VL_CONT_DIFER { get; set; }
        public decimal VL_CONT_DIFER_ANT { get; set; }


        public List<MV_M615> M615 { get; set; }
        public List<MV_M620> M620 { get; set; }

        #endregion
    }
}
