/*
 * Groups two comex process enums. Each member carries a `Description` attribute that holds its
 * display text.
 */
using System.ComponentModel;

using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Comex.Processos.Entidades
{
    public class Enumerados
    {
        public Enumerados()
        {
        }
        /// <summary>
        /// Chooses how amounts are apportioned, by value (0) or by weight (1). Because `PorValor`
        /// is 0, it is also what an unset field of this type holds.
        /// </summary>
        public enum FormaRateio
        {
            [Description("Por Valor")]
            PorValor = 0,
            [Description("Por Peso")]
            PorPeso = 1
        }
        /// <summary>
        /// Lists the eleven standard Incoterms rules, numbered from 1. A `default(FreteIncoterm)`
        /// of 0 therefore matches no member and should be treated as unset.
        /// </summary>
        public enum FreteIncoterm
        {

            [Description("EXW (EX WORKS)")]
            EXW = 1,
            [Description("FCA (FREE CARRIER)")]
            FCA = 2,
            [Description("FAS (FREE ALONGSIDE SHIP)")]
            FAS = 3,
            [Description("FOB (FREE ON BOARD)")]
            FOB = 4,
            [Description("CFR (COST AND FREIGHT)")]
            CFR = 5,
            [Description("CIF (COST, INSURANCE AND FREIGHT)")]
            CIF = 6,
            [Description("CPT (CARRIAGE PAID TO)")]
            CPT = 7,
            [Description("CIP (CARRIAGE AND INSURANCE PAID TO)")]
            CIP = 8,
            [Description("DAP (DELIVERED AT PLACE)")]
            DAP = 9,
            [Description("DPU (DELIVERED AT PLACE UNLOADED)")]
            DPU = 10,
            [Description("DDP (DELIVERED DUTY PAID)")]
            DDP = 11
        }
    }
}
