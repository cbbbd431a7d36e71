using System;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using static AtualizacaoDataBase.Enumerados.ModuloMenuEnum;
using Newtonsoft.Json;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas
{
    public class RotinasAutomaticasIntegracaoRemessasRetornos
    {
        /// <summary>
        /// Hangfire job entry. It passes the routine code to the IntegracaoRemessasRetornos
        /// endpoint, where the remittance and return files are handled.
        /// </summary>
        public void MonitorarRotinasAutomaticasIntegracaoRemessasRetornos(int codRotinasAutomaticas)
        {
            try
            {
                Conn conn = new Conn(true, true);

                // Just the first configured database counts here. An empty list ends the job
                // without a call.
                if (conn != null && conn.connection.DataBase != null && conn.connection.DataBase.Count > 0)
                {
                    var dataBase = conn.connection.DataBase.FirstOrDefault();
                    //Como está usando o Banco Instanciado o código sempre será 1000 o que o faz executar nos bancos de clientes mesmo com a opção desativada. Adicionando esse if impede isso.
                    if (dataBase.CodigoCliente != (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
                    {
                        // The plan PN_INTEGRACAOAUTOMATICAREMESSASERETORNOS is checked on this
                        // context before the routine lookup, and the job stops when it is off.
                        DataBaseEntities db = new DataBaseEntities(true);

                        //Parametros de Validação para inserir tarefa
                        if (!db.ConfGeral.PlanoAtivo(ModuloMenu.PN_INTEGRACAOAUTOMATICAREMESSASERETORNOS))
                            return;

                        // Only routines whose CodTokenAPI joins to a token row qualify. If there
                        // are none, url stays null and nothing is sent.
                        var urlComunicacao = from rot in db.TAB_RotinasAutomaticas
                                             join tok in db.TAB_TokenAPI
                                             on rot.CodTokenAPI equals tok.Cod
                                             select new { rot.UrlComunicacao, tok.Token };

                        var url = urlComunicacao.FirstOrDefault();

                        if (url != null)
                        {
                            Util.API.Comunicacao comunicacao = new Util.API.Comunicacao(url.UrlComunicacao, "api/RotinasAutomaticas/IntegracaoRemessasRetornos", "");
                            //Como a maioria dos métodos depende do token colocar nesta camada evitará repetição de código
                            comunicacao.asAuthenticationHeaderValue("Bearer", url.Token);
                            comunicacao.asTimeOut(30 * 60);
                            // The int becomes a bare JSON number, so 15 turns into "15".
                            string jsonContent = JsonConvert.SerializeObject(codRotinasAutomaticas);
                            comunicacao.PostJsonAsync(jsonContent, null);
                        }
                    }
                }
            }
            catch (RegraDeNegocioException) { }
            catch (Exception) { }
        }
    }
}
