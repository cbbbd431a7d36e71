/*
 * Checks connectivity by delegating to the inherited TestarComunicacao, which looks up the
 * business profile for the configured phone number id.
 */
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades
{
    public class TestarComunicacao : WhatsAppSevice
    {
        #region[Construtor]
        public TestarComunicacao(ParametrosWhatsapp parametros) : base(parametros)
        {}
        #endregion[Construtor]

        #region[Métodos]
        public bool Testar()
        {
            return TestarComunicacao();
        }
        #endregion[Métodos]
    }
}
