/*
 * Deletes a WhatsApp template by passing the id and name from MV_ExcluirTemplate to the inherited
 * DELETE request; the response text is discarded.
 */
using Jalritor.Integracoes.Mensagens.Entidades;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades
{
    public class ExcluirTemplate : WhatsAppSevice
    {
        #region[Construtor]
        public ExcluirTemplate(ParametrosWhatsapp parametros) : base(parametros)
        {}
        #endregion[Construtor]

        #region[Métodos]
        public void Excluir(MV_ExcluirTemplate dados)
        {
            ExcluirTemplateWhatsapp(dados.Id,dados.Nome);
        }
        #endregion[Métodos]
    }
}
