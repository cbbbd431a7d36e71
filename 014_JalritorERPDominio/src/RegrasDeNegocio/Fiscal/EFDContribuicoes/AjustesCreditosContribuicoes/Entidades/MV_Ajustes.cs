/*
 * Screen model for one credit or contribution adjustment that GravarAjustes copies into the
 * database entities. It converts the screen's month-year text into a year-month number, keeps a
 * flag that tells the save between insert and edit, and exposes read-only text for display.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.AjustesCreditosContribuicoes.Entidades
{
    public class MV_Ajustes
    {
        public TipoAjuste TipoAjuste { get; set; }
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public int CodEmpresasMatriz { get; set; }
        public TipoPISCOFINS Tipo { get; set; }
        public string AnoMesTela { get; set; }

        /// <summary>
        /// Backing value for AnoMes, used only when AnoMesTela does not hold a six-character
        /// month-year.
        /// </summary>
        private int anoMes;

        /// <summary>
        /// Screen text wins over the stored value. AnoMesTela "112023" gives 202311; when
        /// AnoMesTela is empty or has another length, the value last assigned through the setter is
        /// returned.
        /// </summary>
        public int AnoMes
        {
            get
            {
                if (!string.IsNullOrEmpty(AnoMesTela) && AnoMesTela.Length == 6)
                    return Evvavex.Util.ConversorHelper.Int(AnoMesTela.Substring(2, 4) + AnoMesTela.Substring(0, 2));
                else
                    return this.anoMes;
            }
            set
            {
                this.anoMes = value;
            }
        }

        public int CodigoCredito { get; set; }
        public string CodigoContribuicao { get; set; }
        public IndicadorAjusteEFDContribuicoes IndicadorAjuste { get; set; }
        public string CodigoAjuste { get; set; }
        public string NumeroDocumento { get; set; }
        public string DescricaoAjuste { get; set; }
        public DateTime? DataReferencia { get; set; }     
        public decimal Valor { get; set; }
       
        /// <summary>
        /// Expects AnoMes to have six digits in yyyyMM form: 202311 gives "11/2023".
        /// </summary>
        public string Periodo
        {
            get
            {
                return string.Format("{0}/{1}", AnoMes.ToString().Substring(4, 2), AnoMes.ToString().Substring(0, 4));
            }
        }

        public string IndicadorAjusteDescricao
        {
            get
            {
                return Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(IndicadorAjuste, true);
            }
        }

        public string TipoDescricao
        {
            get
            {
                return Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(Tipo, true);
            }
        }
    }
}
