/*
 * Posts a Giver payload to a remote API when the current database is not the fixed managing client
 * and the Giver transport module is active in its plan. The URL and bearer token come from the
 * first routine joined to its API token. Failures are swallowed, so the method never throws to its
 * caller.
 */
using System;
using System.Linq;
using AtualizacaoDataBase.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.API;
using Jalritor.Util.Conn;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas
{
    public class RotinasAutomaticasGiver
    {
        public void MonitorarRotinasAutomaticasEnvioGiver(MV_Giver mvGiver)
        {
            // Both catch clauses below discard the exception, so a failed connection, query or
            // post ends the method quietly.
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
                        // The plan check runs before any routine lookup; an inactive module
                        // returns without querying or sending.
                        if (!daBase.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.GiverTransportes)) return;
                        var rotinasAutomaticas = from rot in daBase.TAB_RotinasAutomaticas
                                                 join tok in daBase.TAB_TokenAPI on rot.CodTokenAPI equals tok.Cod
                                                 select new { rot.UrlComunicacao, tok.Token };
                        // No routine joined to a token gives null, and then nothing is posted.
                        var dadosTokenAPI = rotinasAutomaticas.FirstOrDefault();
                        if (dadosTokenAPI != null)
                        {
                            var comunicacao = new Comunicacao(dadosTokenAPI.UrlComunicacao, "api/RotinasAutomaticas/Giver");
                            comunicacao.asAuthenticationHeaderValue("Bearer", dadosTokenAPI.Token);
                            comunicacao.asTimeOut(30 * 60); //deixei alto pois como roda em um processo retorna mais rapido em caso de erro
                            // The whole MV_Giver object is serialized with Newtonsoft's default
                            // settings, so its public members become the JSON body.
                            var conteudo = Newtonsoft.Json.JsonConvert.SerializeObject(mvGiver);
                            // The result of the post is not used, so the API's reply is never
                            // inspected here.
                            comunicacao.PostJsonAsync(conteudo);
                        }
                    }
                }
            }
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
