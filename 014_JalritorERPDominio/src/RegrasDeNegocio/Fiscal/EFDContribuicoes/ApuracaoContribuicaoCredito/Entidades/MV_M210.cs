/*
 * Holds one contribution row: gross revenue, the base and its adjustments, rate or quantity
 * figures, the computed contribution and its adjustments, deferrals and two exclusion values. It
 * also carries an optional M211 and lists of M215 and M220 rows.
 */
#region

using Evvavex.Util;
using System;
using System.Collections.Generic;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M210
    {
        private string _codigoContribuicao;

        /// <summary>
        /// M215 and M220 start as empty lists, but M211 is left null until a caller assigns it.
        /// </summary>
        public MV_M210()
        {
            M215 = new List<MV_M215>();
            M220 = new List<MV_M220>();
        }

        public string CodigoContribuicao
        {
            // Reads send the stored text through Int() and then ToString("00"), which pads the
            // number: 1 becomes "01", 12 stays "12", and 123 stays "123", because "00" pads but
            // never cuts. Null or empty is returned unchanged, and the setter keeps the raw text.
            get
            {
                if (!string.IsNullOrEmpty(_codigoContribuicao))
                    return _codigoContribuicao.Int().ToString("00");
                else
                    return _codigoContribuicao;
            }
            set => _codigoContribuicao = value;
        }

        public Decimal VL_REC_BRT { get; set; }
        public Decimal VL_BC_CONT { get; set; }

        public Decimal VL_AJUS_ACRES_BC_PIS
        {
            get; set;
        }

        public Decimal VL_AJUS_REDUC_BC_PIS
        {
            get; set;
        }

        public Decimal VL_BC_CONT_AJUS
        {
            get; set;
        }

        public Decimal ALIQ_PIS { get; set; }
        public Decimal QUANT_BC_PIS { get; set; }
        public Decimal ALIQ_PIS_QUANT { get; set; }
        public Decimal VL_CONT_APUR { get; set; }
        public Decimal VL_AJUS_ACRES { get; set; }
        public Decimal VL_AJUS_REDUC { get; set; }
        public Decimal VL_CONT_DIFER { get; set; }
        public Decimal VL_CONT_DIFER_ANT { get; set; }
        public Decimal VL_CONT_PER { get; set; }
        public Decimal VALOR_EX_ESPECIFICO { get; set; }
        public Decimal VALOR_EX_GERAL { get; set; }
        public MV_M211 M211 { get; set; }
        public List<MV_M215> M215 { get; set; }
        public List<MV_M220> M220 { get; set; }
    }
}
