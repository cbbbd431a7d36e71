/*
 * Lists the recipient's possible manifestations on an invoice, using six-digit codes rather than a
 * small sequence.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum TipoDeManifestacao
    {
        [Description("Confirmação da Operação")]
        ConfirmacaoDaOperacao = 210200,

        [Description("Ciência da Emissão")]
        CienciaDaEmissao = 210210,

        [Description("Desconhecimento da Operação")]
        DesconhecimentoDaOperacao = 210220,

        [Description("Operação Não Realizada")]
        OperacaoNaoRealizada = 210240,

        /// <summary>
        /// SemManifestacao is 0, the default, so an unset value reads as no manifestation. It is
        /// declared last but sorts first by value.
        /// </summary>
        [Description("Sem manifestação")]
        SemManifestacao = 0
    }
}
