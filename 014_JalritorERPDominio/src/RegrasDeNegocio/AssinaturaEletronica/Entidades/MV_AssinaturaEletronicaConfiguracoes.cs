/*
 * Flat view model of a signature configuration. It carries the company code, name and
 * abbreviation, the provider and template codes, and the per-document-type signature-request
 * settings.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.Entidades
{
    public class MV_AssinaturaEletronicaConfiguracoes
    {
        public int Cod { get; set; }

        public int? CodEmpresas { get; set; }
        public int? CodConfiguradorProvedores { get; set; }
        public int? CodTemplatesMensagens { get; set; }

        public string Empresa { get; set; }
        public string Token { get; set; }

        public Enumerados.TipoDocumentoIntegrar TipoDocumentoIntegrar { get; set; }

        public bool? IntegraTipoDocumento { get; set; }

        public string MensagemSolicitacaoAssinatura { get; set; }
        public string AssuntoSolicitacaoAssinatura { get; set; }
        public string DestinatariosSolicitacaoAssinatura { get; set; }
        public int? ValidadeSolicitacaoAssinatura { get; set; }
        /// <summary>
        /// Unlike AssinaturaEletronicaConfiguracoesMensagens, this model has no
        /// EnviarDocumentoUnico member.
        /// </summary>
        public int? IdPasta { get; set; }
        public string AbreviaturaEmpresa { get; set; }
        public string Descricao { get; set; }
        public bool? EnviarSolicitacaoAssinaturaWhatsApp { get; set; }
    }
}
