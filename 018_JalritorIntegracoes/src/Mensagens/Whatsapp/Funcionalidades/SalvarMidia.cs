/*
 * Uploads a file to WhatsApp in two steps and returns the h value from the upload reply.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Mensagens.Whatsapp.Entidades;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Funcionalidades
{
    public class SalvarMidia : WhatsAppSevice
    {
        public SalvarMidia(ParametrosWhatsapp parametros) : base(parametros)
        {
        }

        /// <summary>
        /// Método que salva uma mídia no whatsapp 
        /// </summary>
        public string Salvar(MV_SalvarMidia dados)
        {
            // Opens an upload session sized by the byte count, for example 2048 for a 2 KB file,
            // and reads the session id from the JSON reply.
            dynamic uploadSessao = JsonHelper.DeserializeObject<object>(CriarSessaoUpload(dados.MediaType, dados.Arquivo.Length));

            // Sends the bytes into that session and returns the reply's h field as a dynamic
            // value.
            return JsonHelper.DeserializeObject<object>(SalvarMidia(dados.Arquivo, dados.MediaType, uploadSessao.id.ToString())).h;
        }
    }
}
