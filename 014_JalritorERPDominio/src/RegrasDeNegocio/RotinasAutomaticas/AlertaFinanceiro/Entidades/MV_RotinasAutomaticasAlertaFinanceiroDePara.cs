/*
 * Maps one message template component to a tag value for a financial alert routine.
 * ConsultarDePara fills it from the database, and MapearEntidade turns it back into a row when
 * Gravar saves the routine.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.Entidades
{
    public class MV_RotinasAutomaticasAlertaFinanceiroDePara : IComparable<MV_RotinasAutomaticasAlertaFinanceiroDePara>
    {
        public string ValorTag { get; set; }

        /// <summary>
        /// Recomputed on every read by converting ValorTag to a TagsAlertaFinanceiro value through
        /// TagsHelper and returning that value's enum description.
        /// </summary>
        public string NomeTag => Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(TagsHelper.RetornaTag<TagsAlertaFinanceiro>(ValorTag), true);

        public string NomeComponenteTemplate { get; set; }

        public int Cod { get; set; }

        public int CodTemplatesComponentes { get; set; }

        public int CodRotinasAutomaticasAlertaFinanceiro { get; set; }

        /// <summary>
        /// Returns 1 when either the tag value or the component name equals the other entry's, and
        /// 0 otherwise. It signals a clash rather than an ordering and never returns a negative
        /// value.
        /// </summary>
        public int CompareTo(MV_RotinasAutomaticasAlertaFinanceiroDePara other)
        {
            if (this.ValorTag == other.ValorTag || this.NomeComponenteTemplate == other.NomeComponenteTemplate)
                return 1;
            else
                return 0;
        }

        /// <summary>
        /// Cod is not copied, so every mapped row is new. On edit, Gravar pairs this with
        /// ExcluirDePara removing the old rows.
        /// </summary>
        public TAB_RotinasAutomaticasAlertaFinanceiroDePara MapearEntidade() => new TAB_RotinasAutomaticasAlertaFinanceiroDePara()
        {
            CodRotinasAutomaticasAlertaFinanceiro = this.CodRotinasAutomaticasAlertaFinanceiro,
            NomeComponente = this.NomeComponenteTemplate,
            ValorTag = this.ValorTag,
            CodTemplatesMensagensComponentes = this.CodTemplatesComponentes
        };
    }
}
