/*
 * Holds the search criteria for withheld-at-source values: tax type, head company, period, a
 * with-balance-only switch, the retention-nature indicator, and the sort column and direction.
 */
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades;
using Jalritor.Util;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ValoresRetidosFonte.Entidades
{
    public class Filtros
    {
        private int anoMes;

        public TipoPISCOFINS Tipo { get; set; }

        public int CodEmpresasMatriz { get; set; }
        public string MesAno { get; set; }
        /// <summary>
        /// When MesAno has exactly six characters in MMYYYY order, the getter moves the last four
        /// before the first two before converting, so "123456" becomes "345612". Otherwise it
        /// returns the value last assigned through the setter.
        /// </summary>
        public int AnoMes
        {
            get
            {
                if (!string.IsNullOrEmpty(MesAno) && MesAno.Length == 6)
                    return ConversorHelper.Int(MesAno.Substring(2, 4) + MesAno.Substring(0, 2));
                else
                    return this.anoMes;
            }
            set { this.anoMes = value; }
        }
        public bool SomenteComSaldo { get; set; }
        public string IndicadorNaturezaRetencao { get; set; }

        public string Ordem { get; set; }
        public SortDirection? DirecaoOrdem { get; set; }
    }
}
