/*
 * Row model shared by the listing query and the save path: CarregarDados fills it from the table,
 * GravarExclusaoBaseCooperativas reads it back, and Periodo and TipoDescricao give display text.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ExclusaoBaseCalculoCooperativas.Entidades
{
    public class MV_ExclusaoBaseCooperativas
    {
        private int anoMes;

        public bool Edit { get; set; }
        public int Cod { get; set; }

        public int CodEmpresasMatriz { get; set; }

        public TipoPISCOFINS Tipo { get; set; }

        public string AnoMesTela { get; set; }

        /// <summary>
        /// A six-character, month-first AnoMesTela takes precedence over the stored value, so while
        /// it is set, assigning AnoMes changes the field but not what is read.
        /// </summary>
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

        public byte CodigoContribuicao { get; set; }

        public decimal? ValorGeral { get; set; }

        public decimal? ValorEspecifico { get; set; }

        public string Periodo
        {
            get
            {
                // Needs AnoMes to have at least six digits: 202403 gives "03/2024".
                return string.Format("{0}/{1}", AnoMes.ToString().Substring(4, 2), AnoMes.ToString().Substring(0, 4));
            }
        }

        public string TipoDescricao
        {
            get
            {
                return EnumHelper.RetornaDescricaoDoEnumerado(Tipo, true);
            }
        }
    }
}
