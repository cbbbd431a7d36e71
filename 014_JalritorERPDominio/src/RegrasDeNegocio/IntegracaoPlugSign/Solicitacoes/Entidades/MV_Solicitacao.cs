/*
 * Carries one signature request between callers and GravarSolicitacao, which copies its request
 * key, document key, recipients, status and text dates into the database entity.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Solicitacoes.Entidades
{
    using Integracoes = Jalritor.Integracoes;
    public class MV_Solicitacao
    {
        public int Cod { get; set; }

        public int IdSolicitacaoAssinatura { get; set; }

        public string ChaveSolicitacaoAssinatura { get; set; }

        public string ChaveDocumento { get; set; }

        public string Destinatarios { get; set; }

        public Integracoes.PlugSign.StatusAssinatura Status { get; set; }

        public int IdStatus { get; set; }

        /// <summary>
        /// Kept as text; GravarSolicitacao stores null when this is null and otherwise parses it
        /// with DateTime.Parse.
        /// </summary>
        public string DataVencimento { get; set; }

        public string DataEnvio { get; set; }

        public string DataUltimaAlteracao { get; set; }

        public int? IdDocumento { get; set; }
        
    }
}
