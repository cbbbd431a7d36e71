/*
 * Message record for the instant-messaging providers, with implicit conversions both ways to
 * ParametrosEnvioMensagem. Only phone and text cross the conversion, so Remetente, HorarioEnvio
 * and ID are dropped going out and left at their defaults coming back.
 */
using System;

namespace Jalritor.Integracoes.MensagemInstantanea.Entidades
{
    public class Mensagem
    {
        public string Remetente { get; set; }
        public string Telefone { get; set; }
        public string Texto { get; set; }
        public DateTime HorarioEnvio { get; set; }
        public int ID { get; set; }

        /// <summary>
        /// The providers take the message as ParametrosEnvioMensagem; the phone and text are the
        /// recipient and content there.
        /// </summary>
        public static implicit operator Mensagens.Entidades.ParametrosEnvioMensagem(Mensagem mensagem)
        {
            // A null message converts to null instead of throwing.
            return mensagem == null ? null : new Mensagens.Entidades.ParametrosEnvioMensagem { TelefoneDestinatario = mensagem.Telefone, ConteudoMensagem = mensagem.Texto };
        }

        public static implicit operator Mensagem(Mensagens.Entidades.ParametrosEnvioMensagem parametros)
        {
            return parametros == null ? null : new Mensagem { Telefone = parametros.TelefoneDestinatario, Texto = parametros.ConteudoMensagem };
        }
    }
}
