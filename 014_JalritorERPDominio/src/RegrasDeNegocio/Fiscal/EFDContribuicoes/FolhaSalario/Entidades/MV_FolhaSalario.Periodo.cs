/*
 * Adds period handling to MV_FolhaSalario. AnoMes prefers a six-character, month-first AnoMesTela
 * over the stored value, and Periodo formats AnoMes back as month/year.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ExclusaoBaseCalculoCooperativas.Entidades;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.FolhaSalario.Entidades
{
    public partial class MV_FolhaSalario
    {
        private int anoMes;
        public string AnoMesTela { get; set; }

        public int AnoMes
        {
            get
            {
                if (!string.IsNullOrEmpty(AnoMesTela) && AnoMesTela.Length == 6)
                    return ConversorHelper.Int(AnoMesTela.Substring(2, 4) + AnoMesTela.Substring(0, 2));
                else
                    return anoMes;
            }
            set
            {
                anoMes = value;
            }
        }

        public string Periodo
        {
            get
            {
                // Expects at least six digits: 202312 gives "12/2023", while a value such as 0
                // makes Substring throw.
                return string.Format("{0}/{1}", AnoMes.ToString().Substring(4, 2), AnoMes.ToString().Substring(0, 4));
            }
        }
    }
}
