/*
 * View model for one mapping between a message template component and a tag value, able to produce
 * its database entity. NomeTag is derived on every read: ValorTag is converted to a
 * TagsEnvioMensagens value and that value's enum description is returned.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.Entidades
{
    public class MV_RotinasAutomaticasEnvioMensagensDePara : IComparable<MV_RotinasAutomaticasEnvioMensagensDePara>
    {
        public string ValorTag { get; set; }
        public string NomeTag { get { return EnumHelper.RetornaDescricaoDoEnumerado(TagsHelper.RetornaTag<TagsEnvioMensagens>(ValorTag), true); } }
        public string NomeComponenteTemplate { get; set; }
        public int Cod { get; set; }
        public int CodTemplatesComponentes { get; set; }
        public int CodRotinasAutomaticasEnvioMensagens { get; set; }

        public int CompareTo(MV_RotinasAutomaticasEnvioMensagensDePara other)
        {
            if (ValorTag == other.ValorTag || NomeComponenteTemplate == other.NomeComponenteTemplate)
                return 1;
            else
                return 0;
        }


        /// <summary>
        /// Leaves Cod unset, so each call yields a fresh row to insert rather than the stored
        /// mapping this view model came from. GravarDePara and the whole-routine save both rely on
        /// this.
        /// </summary>
        public TAB_RotinasAutomaticasEnvioMensagensDePara MapearEntidade()
        {
            return new TAB_RotinasAutomaticasEnvioMensagensDePara()
            {
                CodRotinasAutomaticasEnvioMensagens = this.CodRotinasAutomaticasEnvioMensagens,
                NomeComponente = this.NomeComponenteTemplate,
                ValorTag = this.ValorTag,
                CodTemplatesMensagensComponentes = this.CodTemplatesComponentes
            };
        }
    }
}
