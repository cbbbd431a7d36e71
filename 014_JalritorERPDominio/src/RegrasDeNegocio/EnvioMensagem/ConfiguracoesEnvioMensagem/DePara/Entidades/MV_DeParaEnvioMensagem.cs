/*
 * Holds one de-para entry that links a template component name to a tag value for a message
 * purpose, and maps it to the TAB_ConfiguradorEnvioMensagemDeParaTemplate row that GravarDePara
 * inserts. NomeTag turns the stored tag value into a display description by choosing the tag enum
 * that matches Finalidade. CompareTo marks two entries as similar when they share either the tag
 * value or the component name.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.DePara.Entidades
{
    public class MV_DeParaEnvioMensagem : IComparable<MV_DeParaEnvioMensagem>
    {
        public TipoConteudoMensagem Finalidade { get; set; }

        public string ValorTag { get; set; }

        public string NomeTag
        {
            get
            {
                // Each purpose has its own tag enum, so the same ValorTag is read against a
                // different type depending on Finalidade. A purpose with no branch here returns an
                // empty string without any lookup.
                if (Finalidade == TipoConteudoMensagem.Nota)
                    return ValorTag.RetornaTag<TagsNota>().RetornaDescricaoDoEnumerado(true);
                else if (Finalidade == TipoConteudoMensagem.Romaneio)
                    return ValorTag.RetornaTag<TagsRomaneio>().RetornaDescricaoDoEnumerado(true);
                else if (Finalidade == TipoConteudoMensagem.PreVenda)
                    return ValorTag.RetornaTag<TagsPreVenda>().RetornaDescricaoDoEnumerado(true);
                else if (Finalidade == TipoConteudoMensagem.Pedido)
                    return ValorTag.RetornaTag<TagsPedido>().RetornaDescricaoDoEnumerado(true);
                else if (Finalidade == TipoConteudoMensagem.Visitas)
                    return ValorTag.RetornaTag<TagsVisita>().RetornaDescricaoDoEnumerado(true);
                else if (Finalidade == TipoConteudoMensagem.OrdemServico)
                    return ValorTag.RetornaTag<TagsOrdemServico>().RetornaDescricaoDoEnumerado(true);
                else
                    return string.Empty;

            }
        }

        public string NomeComponenteTemplate { get; set; }

        public int Cod { get; set; }

        public int CodTemplatesComponentes { get; set; }

        public int CodConfiguradorEnvioMensagem { get; set; }

        /// <summary>
        /// Uso: Utilizado para verificação caso exista DeParas iguais ou semelhante
        /// </summary>
        /// <param name="other"></param>
        /// <returns></returns>
        public int CompareTo(MV_DeParaEnvioMensagem other)
        {
            // This returns only 1 (similar) or 0, never a negative value, so it works as a
            // similarity check rather than an ordering. For example, entries with ValorTag "A" and
            // "B" but the same component name return 1. A null other throws on member access.
            if (this.ValorTag == other.ValorTag || this.NomeComponenteTemplate == other.NomeComponenteTemplate) // caso semelhante
                return 1;
            else
                return 0;
        }

        /// <summary>
        /// Cod is not copied to the new row.
        /// </summary>
        public TAB_ConfiguradorEnvioMensagemDeParaTemplate MapearEntidade()
        {
            return new TAB_ConfiguradorEnvioMensagemDeParaTemplate() 
            {
                CodConfiguradorEnvioMensagem = this.CodConfiguradorEnvioMensagem,
                CodTemplatesMensagensComponentes = this.CodTemplatesComponentes,
                Finalidade = this.Finalidade,
                ValorTag = this.ValorTag,
                NomeComponente = this.NomeComponenteTemplate,
            };
        }
    }
}
