/*
 * Holds a signature configuration with its messaging settings and resolves the PlugSign folder for
 * its document type. CarregarPastas fetches the account's folder list with Token once and caches
 * it. ObterIdPastaOuCriar then looks for a folder whose description equals the TipoPasta
 * description for the current document type. When nothing usable is found, it asks the supplied
 * CriarPasta to create one. Token must be set before either call, since both the listing and the
 * creation use it.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Pasta;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Pasta.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.PlugSign;
using Jalritor.Integracoes.PlugSign.Entidades;
using Jalritor.Integracoes.PlugSign.Pasta;
using Jalritor.Integracoes.PlugSign.Pasta.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.Entidades
{
    public class AssinaturaEletronicaConfiguracoesMensagens
    {
        /// <summary>
        /// Null means the folders have not been loaded yet; once set, the list is reused for the
        /// life of the object.
        /// </summary>
        List<Pasta> Pastas;

        public int Cod { get; set; }
        public int CodAssinaturasEletronicasConfiguracoes { get; set; }
        public int? CodConfiguradorProvedores { get; set; }
        public int? CodTemplatesMensagens { get; set; }
        public string Token { get; set; }

        public bool? IntegraTipoDocumento { get; set; }
        public Enumerados.TipoDocumentoIntegrar TipoDocumentoIntegrar { get; set; }
        public int? IdPasta { get; set; }
        public string DestinatariosSolicitacaoAssinatura { get; set; }
        public int? ValidadeSolicitacaoAssinatura { get; set; }
        public string MensagemSolicitacaoAssinatura { get; set; }
        public string AssuntoSolicitacaoAssinatura { get; set; }
        public bool? EnviarSolicitacaoAssinaturaWhatsApp { get; set; }
        public bool? EnviarDocumentoUnico { get; set; }

        public void CarregarPastas()
        {
            // Skips the remote query when the list is already cached.
            if (Pastas != null)
                return;
                
            var config = new ConfiguracoesPlugSign();
            Pastas = new ConsultarPastas(config).Consultar(Token);
        }

        public MV_Pasta ObterIdPastaOuCriar(CriarPasta criadorDePasta)
        {            
            CarregarPastas();

            MV_Pasta mvPasta = new MV_Pasta();

            // Each case pairs the document type with the TipoPasta of the same name and matches
            // folders by exact description text. All six TipoDocumentoIntegrar members have a
            // case. Any other value leaves Id null and TipoPasta at its default before the
            // creation step.
            switch (TipoDocumentoIntegrar)
            {
                case Enumerados.TipoDocumentoIntegrar.Pedidos:
                    mvPasta.Id = Pastas.FirstOrDefault(x => x.Descricao == TipoPasta.Pedidos.RetornaDescricaoDoEnumerado())?.IdPasta;
                    mvPasta.TipoPasta = TipoPasta.Pedidos;
                    break;
                case Enumerados.TipoDocumentoIntegrar.CanhotosNF:
                    mvPasta.Id = Pastas.FirstOrDefault(x => x.Descricao == TipoPasta.CanhotosNF.RetornaDescricaoDoEnumerado())?.IdPasta;
                    mvPasta.TipoPasta = TipoPasta.CanhotosNF;
                    break;
                case Enumerados.TipoDocumentoIntegrar.Duplicatas:
                    mvPasta.Id = Pastas.FirstOrDefault(x => x.Descricao == TipoPasta.Duplicatas.RetornaDescricaoDoEnumerado())?.IdPasta;
                    mvPasta.TipoPasta = TipoPasta.Duplicatas;
                    break;
                case Enumerados.TipoDocumentoIntegrar.Receituarios:
                    mvPasta.Id = Pastas.FirstOrDefault(x => x.Descricao == TipoPasta.Receituarios.RetornaDescricaoDoEnumerado())?.IdPasta;
                    mvPasta.TipoPasta = TipoPasta.Receituarios;
                    break;
                case Enumerados.TipoDocumentoIntegrar.ContratosCompraCPR:
                    mvPasta.Id = Pastas.FirstOrDefault(x => x.Descricao == TipoPasta.ContratosCompraCPR.RetornaDescricaoDoEnumerado())?.IdPasta;
                    mvPasta.TipoPasta = TipoPasta.ContratosCompraCPR;
                    break;
                case Enumerados.TipoDocumentoIntegrar.PreVenda:
                    mvPasta.Id = Pastas.FirstOrDefault(x => x.Descricao == TipoPasta.PreVenda.RetornaDescricaoDoEnumerado())?.IdPasta;
                    mvPasta.TipoPasta = TipoPasta.PreVenda;
                    break;
            }

            // An Id of 0 is treated the same as no match, e.g. a folder listed with IdPasta 0
            // still leads to creation. The created id is set on the result only; the cached Pastas
            // list is not updated.
            if (mvPasta.Id is null || mvPasta.Id == 0)
                mvPasta.Id = criadorDePasta.CriarPastaIntegracao(mvPasta.TipoPasta, Token);

            return mvPasta;
        }
    }
}
