/*
 * Attribute that attaches a title string to an enum member; WhatsappErroHelper reads it.
 */
using System;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Error
{
    public class TituloErro : Attribute
    {
        public TituloErro(string titulo)
        {
            Titulo = titulo;
        }

        public string Titulo { get; set; }
    }
}
