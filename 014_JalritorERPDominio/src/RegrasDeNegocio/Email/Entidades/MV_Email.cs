/*
 * Carries resolved sender settings from the lookup to the send: address, copy and
 * read-confirmation addresses, message text, credentials, SMTP host (optionally "host:port") and
 * the authentication flag.
 */
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Email.Entidades
{
    public class MV_Email
    {
        public string Email { get; set; }
        public string EmailCopia { get; set; }
        public string EmailConfirmacaoLeitura { get; set; }
        public string EmailMensagem { get; set; }
        public string Usuario { get; set; }
        public string Senha { get; set; }
        public string SMTP { get; set; }
        public bool ServidorRequerAutenticacao { get; set; }
    }
}
