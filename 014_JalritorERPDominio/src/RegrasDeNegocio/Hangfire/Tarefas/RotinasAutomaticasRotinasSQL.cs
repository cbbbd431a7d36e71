using AtualizacaoDataBase.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.API;
using Jalritor.Util.Conn;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Web;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas
{
    /// <summary>
    /// Hangfire job that asks the automated-routines service to run one SQL routine.
    /// </summary>
    public class RotinasAutomaticasRotinasSQL
    {
        public void MonitorarRotinasAutomaticasRotinasSQL(int codRotinaSQL)
        {
            try
            {
                // obter conexões
                var conexoes = new Conn(true, true);
                if (conexoes != null && conexoes.connection.DataBase != null && conexoes.connection.DataBase.Any())
                {
                    var conexao = conexoes.connection.DataBase.FirstOrDefault();
                    // On the manager database this job does nothing, so it must run under a client
                    // connection.
                    if (conexao.CodigoCliente != (int)EnumCodigoClienteFixo.EmpresaJalvoTro) // ID de segurança para o banco de dados gerenciador
                    {
                        var daBase = new DataBaseEntities(true);
                        // Returns without a request when the SQL routines plan module is off.
                        if (!daBase.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.RotinasAutomaticasSQL)) return;
                        var rotinasAutomaticas = from rot in daBase.TAB_RotinasAutomaticas
                                                 join tok in daBase.TAB_TokenAPI on rot.CodTokenAPI equals tok.Cod
                                                 select new { rot.UrlComunicacao, tok.Token };
                        // Takes the first routine row joined to a token; none means no call and no
                        // error.
                        var dadosTokenAPI = rotinasAutomaticas.FirstOrDefault();
                        if (dadosTokenAPI != null)
                        {
                            var comunicacao = new Comunicacao(dadosTokenAPI.UrlComunicacao, "api/RotinasAutomaticas/RotinasSQL");
                            comunicacao.asAuthenticationHeaderValue("Bearer", dadosTokenAPI.Token);
                            comunicacao.asTimeOut(30 * 60); //deixei alto pois como roda em um processo retorna mais rapido em caso de erro
                            // The routine code travels as a bare JSON number, e.g. 12 becomes 12.
                            var conteudo = Newtonsoft.Json.JsonConvert.SerializeObject(codRotinaSQL);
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
