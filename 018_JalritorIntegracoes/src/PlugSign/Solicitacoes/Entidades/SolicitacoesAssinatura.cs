namespace Jalritor.Integracoes.PlugSign.Solicitacoes.Entidades
{
    /// <summary>
    /// Signature request record. Dates are kept as strings, so their format is whatever the source
    /// supplies; nothing here parses or validates them.
    /// </summary>
    public class SolicitacoesAssinatura
    {

        /// <summary>
        /// ID da Solicitação de Assinatura do Documento.
        /// </summary>
        public int IdSolicitacaoAssinaturaDocumento { get; set; }

        /// <summary>
        /// Chave de Assinatura
        /// </summary>
        public string ChaveSolicitacaoAssinatura { get; set; }

        /// <summary>
        /// Chave do Documento no Sistema.
        /// </summary>
        public string ChaveDocumento { get; set; }

        /// <summary>
        /// Destinatários
        /// </summary>
        public string Destinatarios { get; set; }

        /// <summary>
        /// Status
        /// </summary>
        public int Status { get; set; }

        /// <summary>
        /// Data de Vencimento
        /// </summary>
        public string DataVencimento { get; set; }
        
        /// <summary>
        /// Data em que a solicitação foi enviada para assinatura.
        /// </summary>
        public string DataEnvio { get; set; }
        /// <summary>
        /// Data da última alteração.
        /// </summary>
        public string DataUltimaAlteracao { get; set; }
    }
}
