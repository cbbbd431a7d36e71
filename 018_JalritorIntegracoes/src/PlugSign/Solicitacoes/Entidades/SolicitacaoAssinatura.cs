/*
 * Domain view of a PlugSign signature request. EnviarSolicitacoes reads Documento, Destinatarios,
 * Assunto, Mensagem, EmailEmCadeia and DataVencimento to build the request, and fills only
 * Solicitacoes on the object it returns.
 */
using Jalritor.Integracoes.PlugSign.Documentos.Entidades;
using System.Collections.Generic;

namespace Jalritor.Integracoes.PlugSign.Solicitacoes.Entidades
{
    public class SolicitacaoAssinatura
    {
        public int IdSolicitacaoAssinaturaDocumento { get; set; }
        public string ChaveSolicitacaoAssinatura { get; set; }

        public string ChaveDocumento { get; set; }
        /// <summary>
        /// These addresses are sent as the request's email list.
        /// </summary>
        public List<string> Destinatarios { get; set; }

        public List<string> DestinatariosEmail { get; set; }

        public List<string> DestinatariosTelefone { get; set; }

        /// <summary>
        /// On mapped results, the status holds the id of a StatusAssinatura value, not the
        /// service's own text.
        /// </summary>
        public string Status { get; set; }
        public string Mensagem { get; set; }
        public string Assunto { get; set; }
        public bool EmailEmCadeia { get; set; }
        public string DataVencimento { get; set; }
        public string DataEnvio { get; set; }
        public string DataUltimaAtualizacao { get; set; }
        public string TamanhoPagina { get; set; }

        public List<List<Campo>> Campos { get; set; }
        public Documento Documento { get; set; }

        public List<SolicitacoesAssinatura> Solicitacoes { get; set; }
    }
}
