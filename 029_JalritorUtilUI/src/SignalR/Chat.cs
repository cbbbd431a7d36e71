using Microsoft.AspNet.SignalR.Client;
using System;
using System.Threading.Tasks;

namespace Jalritor.Util.UI.SignalR
{
    /// <summary>
    /// Classe Chat
    /// </summary>
    /// <remarks>
    /// O Chat se refere ao HUB WEB
    /// Essa classe somente monitora e responde as requisições no WebHub
    /// </remarks>
    public class Chat
    {
        /// <summary>
        /// Objeto HubProxy
        /// </summary>
        public IHubProxy _hub { get; private set; }

        private HubConnection _conexao;
        private string _nomeGrupo;

        /// <summary>
        /// Construtor
        /// </summary>
        public Chat(string nomeGrupo)
        {
            _nomeGrupo = nomeGrupo;
        }

        /// <summary>
        /// Método para retorna a conexão do HUB
        /// </summary>
        /// <param name="url">Url do HUB</param>
        /// <returns>Conexão do HUB</returns>
        public IHubProxy RetornaConexao(string url)
        {
            _conexao = new HubConnection(url);
            IHubProxy hub = _conexao.CreateHubProxy("webhub");
            return hub;
        }

        /// <summary>
        ///  Método para entrar no grupo e ficar monitorando o WebHub
        /// </summary>
        public async Task EntrarGrupo(string url)
        {
            _hub = RetornaConexao(url);

            try
            {
                await _conexao.Start();
                await _hub.Invoke("entrarGrupo", _nomeGrupo);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }
        }

        /// <summary>
        ///  Método para atualizar a resposta do GerenciadorComunicacao.
        /// </summary>
        public async Task AtualizarStatusMensagem(string resposta)
        {
            await _hub.Invoke("receberStatusMensagemEnviadaChat", resposta, _nomeGrupo);
        }

        /// <summary>
        /// Método para enviar mensagem
        /// </summary>
        public async Task EnviarMensagem(string mensagem)
        {
            await _hub.Invoke("receberJson", mensagem, _nomeGrupo);
        }
    }
}
