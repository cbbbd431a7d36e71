using AtualizacaoDataBase.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.API;
using Jalritor.Util.Conn;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas
{
    /// <summary>
    /// Hangfire job that sends one Botrix data-set expression code to the automated-routines
    /// service.
    /// </summary>
    public class RotinasAutomaticasBotrixConjuntoDados
    {
        public void MonitorarRotinasAutomaticasBotrixConjuntoDadosExpressao(int codBotrixConjuntoDadosExpressao)
        {
            // Both handlers swallow the error, so the job always completes from Hangfire's point
            // of view.
            try
            {
                // obter conexões
                var conexoes = new Conn(true, true);
                if (conexoes != null && conexoes.connection.DataBase != null && conexoes.connection.DataBase.Any())
                {
                    var conexao = conexoes.connection.DataBase.FirstOrDefault();
                    if (conexao.CodigoCliente != (int)EnumCodigoClienteFixo.EmpresaJalvoTro) // ID de segurança para o banco de dados gerenciador
                    {
                        var daBase = new DataBaseEntities(true);
                        // Gated by the BotrixDashBoard plan module; when it is off the job ends
                        // before any query.
                        if (!daBase.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.BotrixDashBoard)) return;
                        var rotinasAutomaticas = from rot in daBase.TAB_RotinasAutomaticas
                                                 join tok in daBase.TAB_TokenAPI on rot.CodTokenAPI equals tok.Cod
                                                 select new { rot.UrlComunicacao, tok.Token };
                        var dadosTokenAPI = rotinasAutomaticas.FirstOrDefault();
                        if (dadosTokenAPI != null)
                        {
                            // Posts to IntegracaoBotrixConjuntoDados relative to the stored
                            // service address, with the stored token as a Bearer header.
                            var comunicacao = new Comunicacao(dadosTokenAPI.UrlComunicacao, "api/RotinasAutomaticas/IntegracaoBotrixConjuntoDados");
                            comunicacao.asAuthenticationHeaderValue("Bearer", dadosTokenAPI.Token);
                            // 30 * 60 gives 1800, the same value every sibling job passes.
                            comunicacao.asTimeOut(30 * 60); //deixei alto pois como roda em um processo retorna mais rapido em caso de erro
                            var conteudo = Newtonsoft.Json.JsonConvert.SerializeObject(codBotrixConjuntoDadosExpressao);
                            comunicacao.PostJsonAsync(conteudo);
                        }
                    }
                }
            }
            //As exception abaixo foram adicionadas pois não era necessário o retorno em caso de erro
            catch (RegraDeNegocioException)
            {
                //nao manda msg alguma
            }
            catch (Exception)
            {
                //nao manda msg alguma
            }
        }
    }
}
