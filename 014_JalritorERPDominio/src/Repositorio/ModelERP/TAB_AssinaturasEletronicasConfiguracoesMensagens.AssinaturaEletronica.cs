// Members of TAB_AssinaturasEletronicasConfiguracoesMensagens that the e-signature rules
// (RegrasDeNegocio/AssinaturaEletronica) read; the map leaves them to EF's conventions (a column of
// the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_AssinaturasEletronicasConfiguracoesMensagens
    {
        public bool? IntegraTipoDocumento { get; set; }
        public RegrasDeNegocio.AssinaturaEletronica.Enumerados.TipoDocumentoIntegrar TipoDocumentoIntegrar { get; set; }
        public int? IdPasta { get; set; }
        public string DestinatariosSolicitacaoAssinatura { get; set; }
        public int? ValidadeSolicitacaoAssinatura { get; set; }
        public string MensagemSolicitacaoAssinatura { get; set; }
        public string AssuntoSolicitacaoAssinatura { get; set; }
        public bool? EnviarSolicitacaoAssinaturaWhatsApp { get; set; }
        public bool? EnviarDocumentoUnico { get; set; }
    }
}
