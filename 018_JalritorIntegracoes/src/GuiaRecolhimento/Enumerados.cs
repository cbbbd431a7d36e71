/*
 * Groups three nested enums for the tax-collection guide integration, each member tagged with a
 * System.ComponentModel Description holding its Portuguese display text.
 */
using System.ComponentModel;


namespace Jalritor.Integracoes.GuiaRecolhimento
{
    public class Enumerados
    {
        /// <summary>
        /// Values are implicit, so Homologacao is 0 and Producao is 1, which makes a default
        /// Ambiente equal to Homologacao.
        /// </summary>
        public enum Ambiente
        {
            [Description("Homologação")]
            Homologacao,
            [Description("Produção")]
            Producao,
        }

        /// <summary>
        /// Values run from 0 to 6 in declaration order, so ProcessadaComSucesso is the default 0.
        /// </summary>
        public enum SituacaoGNRE
        {
            [Description("Processada com sucesso")]
            ProcessadaComSucesso,
            [Description("Invalidada pelo Portal")]
            InvalidadaPeloPortal,
            [Description("Invalidada pela UF")]
            InvalidadaPelaUF,
            [Description("Erro de comunicação")]
            ErroComunicacao,
            [Description("Pendência processamento")]
            PendenciaProcessamento,
            [Description("Lote em processamento")]
            LoteEmProcessamento,
            [Description("Não Enviada")]
            NaoEnviada,
        }

        /// <summary>
        /// Numbering starts at 1, so a default TipoICMS of 0 matches no named member.
        /// </summary>
        public enum TipoICMS
        {
            [Description("ICMS")]
            ICMS = 1,
            [Description("ICMS ST")]
            ICMSST = 2,
            [Description("DIFAL")]
            DIFAL = 3,
            [Description("FCP DIFAL")]
            FCPDIFAL = 4,
            [Description("FCP ST")]
            FCPST = 5,
        }
    }
}
