/*
 * Plain data holders for composing an e-mail: AnexoEmail pairs an attachment, held as an untyped
 * object (a file path through the string constructor), with an optional display name, and
 * DestinatarioEmail pairs an address with its recipient kind, which is fixed after construction.
 */
using System.Net.Mail;

namespace Jalritor.Util.UI.Email
{
    public class AnexoEmail
    {
        public AnexoEmail() { }
        public AnexoEmail(string path)
        {
            this.Anexo = path;
        }

        public AnexoEmail(object anexo, string nomeAnexo = "")
        {
            this.Anexo = anexo;
            this.NomeAnexo = nomeAnexo;
        }
        public object Anexo { get; set; }
        public string NomeAnexo { get; set; }
    }

    public class DestinatarioEmail
    {
        /// <summary>
        /// Defaults the recipient kind to Para.
        /// </summary>
        public DestinatarioEmail(string email)
        {
            this.Email = email;
            this.TipoDestinatario = TipoDestinatario.Para;
        }

        public DestinatarioEmail(string email, TipoDestinatario tipoDestinatario)
        {
            this.Email = email;
            this.TipoDestinatario = tipoDestinatario;
        }

        public string Email { get; private set; }
        public TipoDestinatario TipoDestinatario { get; private set; }
    }
}
