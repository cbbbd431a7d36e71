/*
 * Carries one row of a financial alert routine search and builds a readable label from the
 * analysis type plus the date being analysed.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.Entidades
{
    public class MV_ConsultaRotinasAutomaticasAlertaFinanceiro
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public List<int> CodEmpresas { get; set; }
        public int DiasAlerta { get; set; }
        public TipoAnaliseDataAlertaFinanceiro DataAnalise { get; set; }
        public TipoAnaliseAlertaFinanceiro TipoAnalise { get; set; }

        public string TipoAnaliseDescricao
        {
            get
            {
                // Any DataAnalise other than DataEmissao or DataProgramacao falls back to
                // "Vencimento".
                var descricaoDataAnalise = "Vencimento";

                if (this.DataAnalise.Equals(TipoAnaliseDataAlertaFinanceiro.DataEmissao))
                    descricaoDataAnalise = "Emissão";
                else if (this.DataAnalise.Equals(TipoAnaliseDataAlertaFinanceiro.DataProgramacao))
                    descricaoDataAnalise = "Programação";

                // The enum description comes first, so a TipoAnalise described as X with
                // DataEmissao yields "X Emissão".
                return $"{Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(this.TipoAnalise, true)} {descricaoDataAnalise}";
            }
        }
    }
}
