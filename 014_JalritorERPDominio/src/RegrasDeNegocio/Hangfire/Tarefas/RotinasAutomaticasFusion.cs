using System;
using System.Linq;
using AtualizacaoDataBase.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.API;
using Jalritor.Util.Conn;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas
{
    /// <summary>
    /// Hangfire job that asks the automated-routines service to run one Fusion routine for this
    /// client database.
    /// </summary>
    public class RotinasAutomaticasFusion
    {
        public void MonitorarRotinasAutomaticasEnvioFusion(int codRotinasAutomaticasFusion)
        {
            // Nothing is rethrown, so Hangfire never retries a failed run.
            try
            {
                // obter conexões
                var conexoes = new Conn(true, true);
                // Only the first database entry is used; an empty list ends the job silently.
                if (conexoes != null && conexoes.connection.DataBase != null && conexoes.connection.DataBase.Any())
                {
                    var conexao = conexoes.connection.DataBase.FirstOrDefault();
                    if (conexao.CodigoCliente != (int)EnumCodigoClienteFixo.EmpresaJalvoTro) // ID de segurança para o banco de dados gerenciador
                    {
                        var daBase = new DataBaseEntities(true);
                        if (!daBase.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.RotinasAutomaticasFusion))
                            return;
                        // The inner join drops routines whose token code matches no token. With no
                        // ordering, the database decides which row comes first.
                        var rotinasAutomaticas = from rot in daBase.TAB_RotinasAutomaticas
                            join tok in daBase.TAB_TokenAPI on rot.CodTokenAPI equals tok.Cod
                            select new {rot.UrlComunicacao, tok.Token};
                        var dadosTokenAPI = rotinasAutomaticas.FirstOrDefault();
                        if (dadosTokenAPI != null)
                        {
                            var comunicacao = new Comunicacao(dadosTokenAPI.UrlComunicacao,
                                "api/RotinasAutomaticas/Fusion");
                            comunicacao.asAuthenticationHeaderValue("Bearer", dadosTokenAPI.Token);
                            comunicacao.asTimeOut(30 * 60); //deixei alto pois como roda em um processo retorna mais rapido em caso de erro
                            // The body is a bare JSON number: code 57 is sent as 57.
                            var conteudo = Newtonsoft.Json.JsonConvert.SerializeObject(codRotinasAutomaticasFusion);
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
