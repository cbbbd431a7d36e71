/*
 * Carries one collection guide, both as input to issuing and as the record of its outcome. For
 * DARE, Envio reads Receita, NumeroNota, DataReferencia, DataVencimento, ValorTotal and the
 * emitter fields. On success it writes the barcodes, Numero, NossoNumero, PDFGuia, the four
 * amounts and Situacao. On failure it writes only Situacao and Motivo.
 */
using static Jalritor.Integracoes.GuiaRecolhimento.Enumerados;
using System;

namespace Jalritor.Integracoes.GuiaRecolhimento.Entidades
{
    public class GuiaRecolhimento
    {
        public int CodNotas { get; set; }
        public int CodEmpresas { get; set; }
        public int CodClientes { get; set; }

        public int CodGuiaIcms { get; set; }
        public string Recibo { get; set; }
        public int CodGuiaIcmsDocumentos { get; set; }
        public int TipoTitulo { get; set; }
        public string Numero { get; set; }
        public string UfFavorecida { get; set; }
        /// <summary>
        /// Matched by Envio against eight codes; any other value fails the DARE request before
        /// sending.
        /// </summary>
        public string Receita { get; set; }
        public string IdContribuinteEmitente { get; set; }
        public string DocOrigem { get; set; }
        public string ChaveNFe { get; set; }
        public long NumeroNota { get; set; }
        public string Referencia { get; set; }
        public decimal ValorPrincipal { get; set; }
        public decimal ValorJuro { get; set; }
        public decimal ValorMulta { get; set; }
        public decimal ValorAtualizacao { get; set; }
        /// <summary>
        /// Sent as the DARE valor, then replaced by the service's valorTotal after a successful
        /// call.
        /// </summary>
        public decimal ValorTotal { get; set; }
        public DateTime DataVencimento { get; set; }
        public string Convenio { get; set; }
        public string RazaoSocialEmitenteConvenio { get; set; }
        public string InscricaoEstadualEmitente { get; set; }
        public string EnderecoEmitente { get; set; }
        public string EnderecoNumeroEmitente { get; set; }
        public string EnderecoBairroEmitente { get; set; }
        public string MunicipioEmitente { get; set; }
        public string MunicipioEmitenteDescricao { get; set; }
        /// <summary>
        /// Together with CnpjEmitente, RazaoSocialEmitenteConvenio, EnderecoEmitente and
        /// MunicipioEmitenteDescricao, this forms the DARE payer block.
        /// </summary>
        public string UfEnderecoEmitente { get; set; }
        public string CepEmitente { get; set; }
        public string TelefoneEmitente { get; set; }
        public string DetalhamentoReceita { get; set; }
        public string CodigoProdutoPredominante { get; set; }
        public string DescricaoProdutoPredominante { get; set; }
        public string TipoIdentificacaoEmitente { get; set; }
        public string TipoDocOrigem { get; set; }
        public DateTime DataPagamento { get; set; }
        /// <summary>
        /// Formatted as MM/yyyy for the DARE referencia.
        /// </summary>
        public DateTime DataReferencia { get; set; }
        public string TipoIdentificacaoDestinatario { get; set; }
        public string IdContribuinteDestinatario { get; set; }
        public string InscricaoEstadualDestinatario { get; set; }
        public string CnpjDestinatario { get; set; }
        public string CpfDestinatario { get; set; }
        public string RazaoSocialDestinatario { get; set; }
        public string MunicipioDestinatario { get; set; }
        public string MunicipioDestinatarioDescricao { get; set; }

        /// <summary>
        /// Nesse campo uma string com valores separados por vírgula. Ex.: AAC=87654346,AGD=R$
        /// </summary>
        public string CamposExtras { get; set; }
        public string IdentificadorGuia { get; set; }
        public string ContribuinteEmitente { get; set; }
        public TipoICMS TipoGNRE { get; set; }
        public string CnpjEmitente { get; set; }
        /// <summary>
        /// On DARE failure this is rebuilt from the reply messages, each followed by a space; on
        /// success it is left untouched.
        /// </summary>
        public string Motivo { get; set; }
        public string Xml { get; set; }
        public string Pdf { get; set; }
        public decimal ValorSubstituicaoTributaria { get; set; }

        public decimal ValorFCPST { get; set; }

        /// <summary>
        /// Set to ProcessadaComSucesso or PendenciaProcessamento by a DARE call.
        /// </summary>
        public SituacaoGNRE Situacao { get; set; }

        /// <summary>
        /// Receives the DARE documentoImpressao bytes on success.
        /// </summary>
        public byte[] PDFGuia { get; set; }

        public byte[] XMLGuia { get; set; }



        /// <summary>
        /// Filled from codigoBarra48 on DARE success.
        /// </summary>
        public string LinhaDigitavel { get; set; }
        public string CodigoBarras { get; set; }
        public string NossoNumero { get; set; }
        public DateTime DataLimitePagamento { get; set; }
        public string Informacaocomplementar { get; set; }
        public string PeridoReferencia { get; set; }
    }
}
