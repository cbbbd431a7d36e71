/*
 * Lists three e-mail recipient kinds, each with a readable Description attribute.
 */
using System.Web;
using System.ComponentModel;

namespace Jalritor.Util.UI.Email
{
    /// <summary>
    /// Para, being first and unnumbered, gets 0 and is the default.
    /// </summary>
    public enum TipoDestinatario {
        [Description("Destinatário original do e-mail")]
        Para,
        [Description("Destinatário para cópia do e-mail")]
        CopiaPara,
        [Description("Destinatário para cópia oculta do e-mail")]
        CopiaOcultaPara
    }
}
