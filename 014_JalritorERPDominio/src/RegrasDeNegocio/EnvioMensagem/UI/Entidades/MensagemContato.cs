/*
 * Text of one chat message. MensagemEnviada is true unless it is set otherwise.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.UI.Entidades
{
    public class MensagemContato
    {
        public string ConteudoMensagem { get; set; }

        public bool MensagemEnviada { get; set; } = true;
    }
}
