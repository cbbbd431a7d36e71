/*
 * View model of one mapping between a tag value and a template component name. It can be sorted by
 * tag and then by component name, and it can be turned back into the table entity.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.EnvioMensagem.ConfiguracoesEnvioMensagem.Tags;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.DePara.Entidades
{
    public class MV_AssinaturaEletronicaDePara : IComparable<MV_AssinaturaEletronicaDePara>
    {
        public string ValorTag { get; set; }
        /// <summary>
        /// Computed on each read: ValorTag is resolved through TagsHelper to an
        /// AssinaturaEletronicaTags value, and that value's description is returned.
        /// </summary>
        public string NomeTag
        {
            get
            {
                return TagsHelper.RetornaTag<AssinaturaEletronicaTags>(ValorTag).RetornaDescricaoDoEnumerado();
            }
        }
        public string NomeComponenteTemplate { get; set; }
        public int Cod { get; set; }
        public int CodTemplatesComponentes { get; set; }
        public int CodAssinaturasEletronicasConfiguracoes { get; set; }
        public Enumerados.TipoDocumentoIntegrar TipoDocumentoIntegrar { get; set; }

        /// <summary>
        /// Ordinal ordering: for tags "A" and "A", the component names decide; for "A" and "B", the
        /// tags decide. Passing a null other throws.
        /// </summary>
        public int CompareTo(MV_AssinaturaEletronicaDePara other)
        {
            if (ValorTag == other.ValorTag)
                return string.CompareOrdinal(NomeComponenteTemplate, other.NomeComponenteTemplate);

            return string.CompareOrdinal(ValorTag, other.ValorTag);
        }

        /// <summary>
        /// Cod is not copied, so the new entity's key keeps its default value.
        /// </summary>
        public TAB_AssinaturasEletronicasDePara MapearEntidade()
        {
            return new TAB_AssinaturasEletronicasDePara
            {
                CodAssinaturasEletronicasConfiguracoes = CodAssinaturasEletronicasConfiguracoes,
                CodTemplatesMensagensComponentes = CodTemplatesComponentes,
                NomeComponente = NomeComponenteTemplate,
                ValorTag = ValorTag,
                TipoDocumentoIntegrar = TipoDocumentoIntegrar
            };
        }
    }
}
