/*
 * Holds a message's text, sender user, receiver entity and receiver type, and maps it to a
 * TAB_MensagensProvedores row.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.Mensagens.Entidades
{
    public class MV_Mensagem
    {
        public string ConteudoMensagem { get; set; }
        public int CodUsuariosEmissor { get; set; }
        public int CodEntidadeReceptor { get; set; }
        public TipoReceptorMensagem TipoReceptor { get; set; }

        /// <summary>
        /// Only ConteudoMensagem is copied into the new row. Sender, receiver and type are left
        /// unset.
        /// </summary>
        public TAB_MensagensProvedores MapearEntidade()
        {
            return new TAB_MensagensProvedores()
            {
                ConteudoMensagem = ConteudoMensagem,
            };
        }
    }
}
