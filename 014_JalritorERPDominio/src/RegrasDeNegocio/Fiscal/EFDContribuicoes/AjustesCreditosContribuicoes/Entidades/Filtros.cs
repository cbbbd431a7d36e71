/*
 * Carries the search criteria for credit and contribution adjustments: the adjustment type, head
 * company, PIS/COFINS kind, the screen's month-year text and the sort column and direction.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.AjustesCreditosContribuicoes.Entidades
{
    public class Filtros
    {
        public TipoAjuste TipoAjuste { get; set; }
        public int CodEmpresasMatriz { get; set; }
        public TipoPISCOFINS Tipo { get; set; }
        public string MesAno { get; set; }


        /// <summary>
        /// For a six-character MesAno such as "032024", the year part "2024" is moved ahead of the
        /// month "03", giving 202403. Any other length is converted as it stands, with no
        /// reordering.
        /// </summary>
        public int AnoMes
        {
            get
            {
                int anoMes = Evvavex.Util.ConversorHelper.Int(MesAno);

                if (MesAno != null && MesAno.Length == 6)
                    anoMes = Evvavex.Util.ConversorHelper.Int(MesAno.Substring(2, 4) + MesAno.Substring(0, 2));

                return anoMes;
            }
        }

        public string Ordem { get; set; }
        public SortDirection? DirecaoOrdem { get; set; }
    }
}
