/*
 * Holds the filter and sort settings for a saldos e créditos search, with the period given either
 * as a MesAno string or as a set AnoMes.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades
{
    public class Filtros
    {
        private int anoMes;

        public TipoPISCOFINS Tipo { get; set; }

        public string MesAno { get; set; }

        /// <summary>
        /// Código da loja
        /// </summary>
        public int CodEmpresasMatriz { get; set; }

        public int AnoMes
        {
            get
            {
                // A six-character MesAno takes precedence and is rearranged: "032024" gives
                // "2024"+"03", so AnoMes is 202403; otherwise the value set through the setter is
                // returned.
                if (!string.IsNullOrEmpty(MesAno) && MesAno.Length == 6)
                    return Evvavex.Util.ConversorHelper.Int(MesAno.Substring(2, 4) + MesAno.Substring(0, 2));

                return anoMes;
            }
            set
            {
                anoMes = value;
            }
        }

        public bool SomenteComSaldo { get; set; }

        public int CodigoCredito { get; set; }

        public bool GeradoPelaApuracao { get; set; }

       
        public bool FiltrarGeradoPelaApuracao { get; set; } = false;



        public string Ordem { get; set; }
        public SortDirection? DirecaoOrdem { get; set; }


    }


}
