/*
 * Groups the fixed code lists used by the EFD ICMS/IPI fiscal rules as enums nested inside the
 * Enumerados class, so callers write Enumerados.SituacaoFiscalNF and so on. Each member carries a
 * DescriptionAttribute from System.ComponentModel with the text to show for it, which code can
 * read by reflection. In three of the four enums, apart from the NaoInformado members, a member's
 * integer value is the fiscal code at the start of its description, so a cast to int yields the
 * code to write out.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI
{
    public class Enumerados
    {
        /// <summary>
        /// No member sets a value, so members number from 0 in declaration order:
        /// IndustrialTransformacao is 0 and Outros is 9. Inserting or reordering members shifts
        /// every later value, including values already stored elsewhere.
        /// </summary>
        public enum ClassificacaoContribuinteIPI
        {
            [Description("Industrial - Transformação")]
            IndustrialTransformacao,

            [Description("Industrial - Beneficiamento")]
            IndustrialBeneficiamento,

            [Description("Industrial - Montagem")]
            IndustrialMontagem,

            [Description("Industrial - Acondicionamento ou Reacondicionamento")]
            IndustrialAcondicionamentoReacondicionamento,

            [Description("Industrial - Renovação ou Recondicionamento")]
            IndustrialRenovacaoRecondicionamento,

            [Description("Equiparado a industrial - Por opção")]
            EquiparadoIndustrialPorOpçcao,

            [Description("Equiparado a industrial - Importação Direta")]
            EquiparadoIndustrialImportacaoDireta,

            [Description("Equiparado a industrial - Por lei específica")]
            EquiparadoIndustrialPorLeiEspecifica,

            /// <summary>
            /// The codes 05, 06 and 07 in this text match the values of the three members just
            /// above: EquiparadoIndustrialPorOpçcao is 5, EquiparadoIndustrialImportacaoDireta is 6
            /// and EquiparadoIndustrialPorLeiEspecifica is 7. This member itself is 8.
            /// </summary>
            [Description("Equiparado a industrial - Não enquadrado nos códigos 05, 06 ou 07")]
            EquiparadoIndustrialNaoEnquadradoCodigos_05_06_07,

            [Description("Outros")]
            Outros
        }

        /// <summary>
        /// Values are the two-digit ICMS situation codes from the descriptions, so Diferimento is
        /// 51 and Outras is 90. The codes skip numbers, so not every integer between 0 and 90 maps
        /// to a member.
        /// </summary>
        public enum ClassificacaoFiscalICMS
        {
            /// <summary>
            /// NaoInformado and TributadaIntegral both hold 0, so at run time they are one value.
            /// Comparing, switching, or looking up a name or description for 0 cannot tell which
            /// one was meant.
            /// </summary>
            [Description("Não Informado (Segue tributação do produto)")]
            NaoInformado = 0,

            [Description("00 - Tributada integralmente")]
            TributadaIntegral = 0,

            [Description("10 - Tributada e com cobrança do ICMS por substituição tributária")]
            TributadaIntegralCobrancaICMSST = 10,

            [Description("20 - Tributada com redução de base de cálculo")]
            TributadaReducaoBaseCalculo = 20,

            [Description("30 - Isenta ou não tributada e com cobrança do ICMS por substituição tributária")]
            IsentaNaoTributadaCobrançaICMSST = 30,

            [Description("40 - Isenta")]
            Isenta = 40,

            [Description("41 - Não tributada")]
            NaoTributada = 41,

            [Description("50 - Suspensão")]
            Suspensao = 50,

            [Description("51 - Diferimento")]
            Diferimento = 51,

            [Description("60 - ICMS cobrado anteriormente por substituição tributária")]
            ICMSSTCobradoAnteriormente = 60,

            [Description("70 - Tributada com redução da base de cálculo e cobrança do ICMS por substituição tributária")]
            TributadaReducaoBaseCalculoICMSST = 70,

            [Description("90 - Outras")]
            Outras = 90
        }

        /// <summary>
        /// Values are the three-digit Simples Nacional codes shown in the descriptions, from
        /// TributadaPermissaoCredito at 101 to Outros at 900. NaoInformado is 0 and stands for no
        /// code.
        /// </summary>
        public enum ClassificacaoFiscalICMSSimplesNacional
        {
            [Description("Não Informado (Segue tributação do produto)")]
            NaoInformado = 0,

            [Description("101 – Tributada pelo Simples Nacional com permissão de crédito")]
            TributadaPermissaoCredito = 101,

            [Description("102 – Tributada pelo Simples Nacional sem permissão de crédito")]
            TributadaSemPermissaoCredito = 102,

            [Description("103 – Isenção do ICMS no Simples Nacional para faixa de receita bruta")]
            IsencaoFaixaReceitaBruta = 103,

            [Description("201 – Tributada pelo Simples Nacional com permissão de crédito e com cobrança do ICMS por ST")]
            TributadaPermissaoCreditoICMSST = 201,

            [Description("202 – Tributada pelo Simples Nacional sem permissão de crédito e com cobrança do ICMS por ST")]
            TributadaSemPermissaoCreditoICMSST = 202,

            [Description("203 – Isenção do ICMS no Simples Nacional para faixa de receita bruta e com cobrança do ICMS por ST")]
            IsencaoFaixaReceitaBrutaICMSST = 203,

            [Description("300 – Imune – Classificam-se neste código as operações praticadas por optantes pelo Simples Nacional contempladas com imunidade do ICMS")]
            Imune = 300,

            [Description("400 – Não tributada pelo Simples Nacional")]
            NaoTributada = 400,

            [Description("500 – ICMS cobrado anteriormente por substituição tributária(substituído) ou por antecipação")]
            ICMSSTCobradoAnteriormente = 500,

            [Description("900 – Outros")]
            Outros = 900
        }

        public enum SituacaoFiscalNF
        {
            /// <summary>
            /// NaoInformado is set to -1 with an empty description, which leaves 0 for the first
            /// real situation.
            /// </summary>
            [Description("")]
            NaoInformado = -1,

            /// <summary>
            /// Each member from here on has no value of its own and is one more than the member
            /// before it. So after -1, DocumentoRegular is 0 and DocumentoFiscalRegimeEspecial is
            /// 8, matching the 00 to 08 prefixes. Inserting a member in the middle would break that
            /// match.
            /// </summary>
            [Description("00 - Documento regular")]
            DocumentoRegular,

            [Description("01 - Escrituração extemporânea de documento regular")]
            EscrituracaoExtemporaneaDocumentoRegular,

            [Description("02 - Documento cancelado")]
            DocumentoCancelado,

            [Description("03 - Escrituração extemporânea de documento cancelado")]
            EscrituracaoExtemporaneaDocumentoCancelado,

            [Description("04 - NF-e, NFC-e ou CT-e - denegado")]
            DocumentoDenegado,

            [Description("05 - NF-e, NFC-e ou CT-e - Numeração inutilizada")]
            NumeracaoInutilizada,

            [Description("06 - Documento Fiscal Complementar")]
            DocumentoComplementar,

            [Description("07 - Escrituração extemporânea de documento complementar")]
            EscrituracaoExtemporaneaDocumentoComplementar,

            [Description("08 - Documento Fiscal emitido com base em Regime Especial ou Norma Específica")]
            DocumentoFiscalRegimeEspecial
        }
    }
}
