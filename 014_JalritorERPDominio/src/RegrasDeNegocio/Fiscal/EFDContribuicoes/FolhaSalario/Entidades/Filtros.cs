/*
 * Holds the listing filter and sort choice for payroll records. AnoMes reorders a six-character,
 * month-first MesAno, so "122023" becomes 202312; other lengths keep ConversorHelper.Int's result
 * for the raw string.
 */
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.FolhaSalario.Entidades
{
    public class Filtros
    {

        public int CodEmpresasMatriz { get; set; }
        public string MesAno { get; set; }

        public int AnoMes
        {
            get
            {
                int AnoMes = ConversorHelper.Int(MesAno);
                if (MesAno != null && MesAno.Length == 6)
                    AnoMes = ConversorHelper.Int(MesAno.Substring(2, 4) + MesAno.Substring(0, 2));

                return AnoMes;
            }
        }

        public string Ordem { get; set; }
        public SortDirection? DirecaoOrdem { get; set; }

    }
}
