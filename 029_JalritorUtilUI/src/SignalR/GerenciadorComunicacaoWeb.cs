using Evvavex.Serialization.Json;
using Microsoft.AspNet.SignalR.Client;
using System;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Timers;
using System.Web;

namespace Jalritor.Util.UI.SignalR
{
    /// <summary>
    /// Classe para gerenciar requisições dos aplicativos para envio de dados para impressão no Gerenciador de Comunicação WEB
    /// Essa classe faz conexão com o WebHub do Gerenciador de Comunicação WEB
    /// E quando invocar o método para iniciar uma comunicação, esse fica aguarda a resposta do Gerenciador
    /// </summary>
    public class GerenciadorComunicacaoWeb
    {
        /// <summary>
        /// Classe para dados que é retornado ou que deve ser enviado para o WEBHub
        /// </summary>
        public class DadosComunicacao
        {
            /// <summary>
            /// Construtor
            /// </summary>
            public DadosComunicacao()
            {
                Mensagem = "Aguarde";
                TipoComunicacao = TipoComunicacao.Cupom;
                Conteudo = string.Empty;
                ImpressoraOuPath = string.Empty;
                TokenComunicacao = string.Empty;
            }

            /// <summary>
            /// Construtor
            /// </summary>
            /// <param name="mensagem">Mensagem para retorno da comunicação</param>
            /// <param name="tipoComunicacao">Tipo de Comunicação: Cupom, Etiqueta, TEF e TESTE DE CONEXÃO</param>
            /// <param name="conteudo">Conteúdo para impressão, deve ser passado em HTML</param>
            /// <param name="impressoraOuPath">
            ///     Impressora: Deve se passar o nome da impressora; 
            ///     Etiqueta: Deve ser passado em conteúdo, deve ser passado a conteúdo em zpl;
            ///     TEF: Deve ser passado o caminho para salvar o arquivo;
            ///     TESTE DE CONEXÃO: Nesse caso não precisa passar nada;                
            /// </param>
            /// <param name="tokenComunicacao">Token para a requisição do Gerenciador de Comunicação</param>
            public DadosComunicacao(string mensagem, TipoComunicacao tipoComunicacao, string conteudo, string impressoraOuPath, string tokenComunicacao)
            {
                Mensagem = mensagem;
                TipoComunicacao = tipoComunicacao;
                Conteudo = conteudo;
                ImpressoraOuPath = impressoraOuPath;
                TokenComunicacao = tokenComunicacao;
            }

            /// <summary>
            /// Construtor
            /// </summary>
            /// <param name="Mensagem">Mensagem para retorno da comunicação</param>
            /// <param name="tipoComunicacao">Tipo de Comunicação: Cupom, Etiqueta, TEF e TESTE DE CONEXÃO</param>
            /// <param name="byteConteudo">Conteúdo para impressão em bytes</param>
            /// <param name="impressoraOuPath">
            ///     Impressora: Deve se passar o nome da impressora; 
            ///     Etiqueta: Deve ser passado em conteúdo, deve ser passado a conteúdo em zpl;
            ///     TEF: Deve ser passado o caminho para salvar o arquivo;
            ///     TESTE DE CONEXÃO: Nesse caso não precisa passar nada;                
            /// </param>
            /// <param name="tokenComunicacao">Token para a requisição do Gerenciador de Comunicação</param>
            public DadosComunicacao(string Mensagem, TipoComunicacao tipoComunicacao, byte[] byteConteudo, string impressoraOuPath, string tokenComunicacao)
            {
                this.Mensagem = Mensagem;
                this.TipoComunicacao = tipoComunicacao;
                this.ByteConteudo = byteConteudo;
                this.ImpressoraOuPath = impressoraOuPath;
                this.TokenComunicacao = tokenComunicacao;
            }

            /// <summary>
            /// Retorno do Gerenciador de Impressão
            /// </summary>
            public string Mensagem { get; set; }

            /// <summary>
            /// Tipo de requisição Cupom, Etiqueta, TEF e TESTE DE CONEXÃO
            /// </summary>
            public TipoComunicacao TipoComunicacao { get; set; }

            /// <summary>
            /// Conteudo para impressão, deve ser passado em HTML
            /// </summary>
            public string Conteudo { get; set; }

            /// <summary>
            /// Conteudo para impressão, deve ser passado neste atributo em bytes pode ser utilizado PDF
            /// </summary>
            public byte[] ByteConteudo { get; set; }

            /// <summary>
            /// Impressora: Deve se passar o nome da impressora; 
            /// Etiqueta: Deve ser passado em conteúdo, deve ser passado a conteúdo em zpl;
            /// TEF: Deve ser passado o caminho para salvar o arquivo;
            /// TESTE DE CONEXÃO: Nesse caso não precisa passar nada;
            /// </summary>
            public string ImpressoraOuPath { get; set; }

            /// <summary>
            /// Token para a requisição do Gerenciador de Comunicação
            /// </summary>
            public string TokenComunicacao { get; set; }

            /// <summary>
            /// Token para a transação TEF, o Gerenciador de Comunciação web deve retornar esse token
            /// </summary>
            public string TokenTransacao { get; set; }

            /// <summary>
            /// Erro ao enviar impressão pode ser TEF, Erro em Cupom
            /// </summary>
            public bool Erro { get; set; } = false;
        }

        /// <summary>
        /// Enumerado com o Tipo de Comunicação
        /// </summary>
        public enum TipoComunicacao
        {
            /// <summary>
            /// Tipo de Comunicação TEF
            /// </summary>
            TEF,
            /// <summary>
            /// Tipo de Comunicação Etiqueta
            /// </summary>
            Etiqueta,
            /// <summary>
            /// Tipo de Comunicação Cupom
            /// </summary>
            Cupom,
            /// <summary>
            /// Tipo de Comunicação Teste de Conexão
            /// </summary>
            TesteConexao,
            /// <summary>
            /// Tipo de Comunicação Erro
            /// </summary>
            Erro,
            /// <summary>
            /// Tipo de Comunicação Catraca de Acesso
            /// </summary>
            CatracaAcesso,
            /// <summary>
            /// Tipo de Comunicação da Maquininha da POSStone MP35P
            /// </summary>
            POSStone
        }

        /// <summary>
        /// Objeto para comunicação na Web com a WebHub
        /// </summary>
        public IHubProxy HubProxy { get; private set; }

        private HubConnection _conexao;
        private EventWaitHandle _waitHandle;
        private string _nomeGrupo;
        private string _urlWebHub;

        private DadosComunicacao _dados;
        private HttpContext _currentContext;
        private string _tokenTransacao;

        /// <summary>
        /// Construtor
        /// </summary>
        /// <param name="nomeGrupo">Nome do grupo da requisição, o mesmo pode ser produto Ex.: OrcamentoAdmission, ClinicaAdmission</param>
        /// <param name="tipoComunicacao">Tipo de Comunicação: Cupom, Etiqueta, TEF e TESTE DE CONEXÃO</param>
        /// <param name="conteudo">Conteúdo para impressão, deve ser passado em HTML</param>
        /// <param name="impressoraOuPath">
        ///     Impressora: Deve se passar o nome da impressora; 
        ///     Etiqueta: Deve ser passado em conteúdo, deve ser passado a conteúdo em zpl;
        ///     TEF: Deve ser passado o caminho para salvar o arquivo;
        ///     TESTE DE CONEXÃO: Nesse caso não precisa passar nada;                
        /// </param>
        public GerenciadorComunicacaoWeb(string nomeGrupo, TipoComunicacao tipoComunicacao,
            string conteudo, string impressoraOuPath, byte[] cupom = null, HttpContext context = null)
        {
            if (context == null)
                context = HttpContext.Current;

            _currentContext = context;
            _nomeGrupo = nomeGrupo;
            _dados = new DadosComunicacao("Aguarde", tipoComunicacao, conteudo, impressoraOuPath, nomeGrupo);
        }

        /// <summary>
        /// Construtor
        /// </summary>
        /// <param name="nomeGrupo">Nome do grupo da requisição, o mesmo pode ser produto Ex.: OrcamentoAdmission, ClinicaAdmission</param>
        /// <param name="tipoComunicacao">Tipo de Comunicação: Cupom, Etiqueta, TEF e TESTE DE CONEXÃO</param>
        /// <param name="conteudo">Conteúdo para impressão em bytes</param>
        /// <param name="impressoraOuPath">
        ///     Impressora: Deve se passar o nome da impressora; 
        ///     Etiqueta: Deve ser passado em conteúdo, deve ser passado a conteúdo em zpl;
        ///     TEF: Deve ser passado o caminho para salvar o arquivo;
        ///     TESTE DE CONEXÃO: Nesse caso não precisa passar nada;                
        /// </param>
        public GerenciadorComunicacaoWeb(string nomeGrupo, TipoComunicacao tipoComunicacao,
            byte[] conteudo, string impressoraOuPath, byte[] cupom = null, HttpContext context = null)
        {
            if (context == null)
                context = HttpContext.Current;

            _currentContext = context;
            _nomeGrupo = nomeGrupo;
            _dados = new DadosComunicacao("Aguarde", tipoComunicacao, conteudo, impressoraOuPath, nomeGrupo);
        }

        /// <summary>
        /// Construtor
        /// </summary>
        public GerenciadorComunicacaoWeb(string nomeGrupo, string conteudo, string urlWebhub, TipoComunicacao tipoComunicacao)
        {
            _urlWebHub = urlWebhub;
            _nomeGrupo = nomeGrupo;

            _dados = new DadosComunicacao("Aguarde", tipoComunicacao, conteudo, "", nomeGrupo);
        }

        /// <summary>
        /// Método para retorna a conexão do HUB
        /// </summary>
        /// <param name="entrarGrupo">Indica se a conexão deve ser iniciada e entrar no grupo</param>
        public async Task<IHubProxy> RetornaConexao(bool entrarGrupo = false)
        {
            string url = String.Empty;

            if (string.IsNullOrWhiteSpace(_urlWebHub))
            {
                url = $"{_currentContext.Request.Url.Scheme}://{_currentContext.Request.Url.Host}:{_currentContext.Request.Url.Port}/{UrlHelper.ResolveUrl("~/", _currentContext)}";
            }
            else url = _urlWebHub;

            //Antes de tentar fazer a conexão verifica se o webhub está acessível
            if (!await this.EnderecoAcessivel(url))
                throw new Exception("Falha ao comunicar com servidor externo: " + url);

            _conexao = new HubConnection(url);

            //Cria o HubProxy
            IHubProxy proxy = _conexao.CreateHubProxy("webhub");

            if (entrarGrupo)
            {
                await _conexao.Start();
                await proxy.Invoke("entrarGrupo", _nomeGrupo);
            }

            return proxy;
        }

        private async Task<bool> EnderecoAcessivel(string url)
        {
            try
            {
                using (var client = new HttpClient())
                {
                    client.Timeout = TimeSpan.FromSeconds(10);
                    var response = await client.GetAsync(url);
                    return response.IsSuccessStatusCode;
                }
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Enviar mensagem JSON para o servidor da Requisição
        /// </summary>
        public async Task ReceberJson()
        {
            IHubProxy hubProxy = await RetornaConexao(true);
            try
            {
                await hubProxy.Invoke("receberJson", JsonHelper.SerializeObject(_dados), _nomeGrupo);
            }
            finally
            {
                _conexao.Dispose();
            }
        }

        /// <summary>
        /// Método principal que faz as atividades com o Gerenciador de Comunicação Web
        /// Esse método faz a conexão com o WebHub do Gerenciador de Comunicação Web
        /// Esse método aguarda o retorno do Gerenciador de Comunicação Web.
        /// </summary>
        /// <param name="codUsuarios">Código do usuário, usado no log das transações TEF</param>
        public async Task<DadosComunicacao> Conecta(int? codUsuarios = 0)
        {
            //Obtém o HubProxy
            HubProxy = await RetornaConexao();

            _tokenTransacao = string.Empty;

            //Espera uma transação, a transação é finalizada no método on abaixo
            _waitHandle = new EventWaitHandle(false, EventResetMode.AutoReset);

            //Inicia o evento.
            HubProxy.On("receberJson", mensagem =>
            {
                if (codUsuarios > 0)
                {
                    try
                    {
                        ArquivoLogTEFHelper.Salvar($"TEF", $"Usuário: {codUsuarios} recebeu a seguinte mensagem: {mensagem}");
                    }
                    catch (Exception ex)
                    {
                        //Caso ocorra exceção não interrompe o fluxo, apenas o log não será gravado
                    }
                }
                _dados = JsonHelper.DeserializeObject<DadosComunicacao>(mensagem);

                if (_dados.TipoComunicacao == TipoComunicacao.TEF)
                {
                    //Apenas finaliza a requisição caso seja a requisição para o Systemgo e 
                    //o token da classe seja igual ao token retornado do Gerenciador de Comunicação
                    //Esse tratamento se faz necessário para não finalizar a requisição caso outro sistema faça a requisição TEF ao mesmo tempo que o SMA
                    //Nesse caso esse tratamento faz com que o SMA finalize a requisição apenas quando receber a mensagem para finalizar.
                    if (_dados.TokenTransacao == _tokenTransacao) _waitHandle.Set();
                }
                else _waitHandle.Set();
            });

            try
            {
                //Identifica a transação para TEF
                if (_dados.TipoComunicacao == TipoComunicacao.TEF)
                {
                    _tokenTransacao = TokenHelper.GerarToken();
                    _dados.TokenTransacao = _tokenTransacao;
                }

                //Converte o objeto de Dados para Json e envia 
                string envioJson = JsonHelper.SerializeObject(_dados);

                await _conexao.Start();
                await HubProxy.Invoke("entrarGrupo", _nomeGrupo);

                //Caso seja Stone, quem envia a mensagem é o GerenciadorComunicacao que está rodando na maquina do Caixa que tem o dispositivo POSStone
                if (!_dados.TipoComunicacao.Equals(TipoComunicacao.POSStone))
                    await HubProxy.Invoke("enviarJson", envioJson, _nomeGrupo);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex.InnerException);
            }

            if (_dados.TipoComunicacao == TipoComunicacao.TEF && codUsuarios > 0)
            {
                try
                {
                    ArquivoLogTEFHelper.Salvar($"TEF", $"Usuário: {codUsuarios} iniciou transação TEF {JsonHelper.SerializeObject(_dados)}");
                }
                catch (Exception ex)
                {
                    //Caso ocorra exceção não interrompe o fluxo, apenas o log não será gravado
                }
            }

            //Inicia  o cálculo para receber o tempo máximo de espera; Caso Webhub dê erro ou Gerenciador de comunicação;
            System.Timers.Timer timer = new System.Timers.Timer(30000);

            if (_dados.TipoComunicacao == TipoComunicacao.TEF) timer.Interval = 1200000;
            else if (_dados.TipoComunicacao.Equals(TipoComunicacao.POSStone)) timer.Interval = 1200000;   //20 minutos de timeout, para operações nos maquininhas 

            timer.Enabled = true;
            timer.Elapsed += OnTimedEvent;

            //Fica aguardando a requisição.
            await Task.Run(() => _waitHandle.WaitOne());

            //Finaliza o objeto Timer
            timer.Dispose();

            //Desconecta o WEBHUB, com isso libera a porta de conexão do Desktop, que pode ser reutilizada
            _conexao.Dispose();

            //Retorna os dados para a Page que chamou esse método.
            return _dados;
        }

        private void OnTimedEvent(Object source, ElapsedEventArgs e)
        {
            _dados.Mensagem = "Gerenciador Offline ou Problema na Conexão!";

            //Troca a variável de contexto
            if (_dados.TipoComunicacao == TipoComunicacao.TEF)
            {
                _dados.TipoComunicacao = TipoComunicacao.Erro;
                _waitHandle.Set();
            }
            else _waitHandle.Set();
        }
    }
}
