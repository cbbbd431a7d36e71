using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE
{
    public class Enumerados
    {
        /// <summary>
        /// Values are explicit, so reordering members keeps each number.
        /// </summary>
        public enum TipoAgrupamentoDRE
        {
            [Description("Período")]
            Periodo = 0,

            [Description("Por Mês")]
            PorMes = 1,

            [Description("Por Ano")]
            PorAno = 2
        }
    }
}
