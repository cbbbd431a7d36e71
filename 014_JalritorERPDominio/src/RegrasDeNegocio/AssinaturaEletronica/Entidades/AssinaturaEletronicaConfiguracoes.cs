/*
 * Plain data holder for an electronic-signature configuration: company, token, description and
 * per-document-type settings. GravarConfiguracoes reads only Cod, CodEmpresas, Token and Descricao
 * from it.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.Entidades
{
    public class AssinaturaEletronicaConfiguracoes
    {
        public int Cod { get; set; }
        public int? CodEmpresas { get; set; }
        public string Token { get; set; }
        public string Descricao { get; set; }

        /// <summary>
        /// The nullable members let a setting stay unset, as distinct from false or 0.
        /// </summary>
        public bool? IntegraTipoDocumento { get; set; }
        public Enumerados.TipoDocumentoIntegrar TipoDocumentoIntegrar { get; set; }
        public int? IdPasta { get; set; }
        public string DestinatariosSolicitacaoAssinatura { get; set; }
        public int? ValidadeSolicitacaoAssinatura { get; set; }
        public string MensagemSolicitacaoAssinatura { get; set; }
        public string AssuntoSolicitacaoAssinatura { get; set; }
        public bool? EnviarSolicitacaoAssinaturaWhatsApp { get; set; }
        public bool? EnviarDocumentoUnico { get; set; }
    }
}
