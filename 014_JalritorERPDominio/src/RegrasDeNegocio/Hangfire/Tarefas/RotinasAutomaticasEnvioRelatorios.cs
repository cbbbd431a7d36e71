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
    public class RotinasAutomaticasEnvioRelatorios
    {
        /// <summary>
        /// Hangfire job entry. It hands the routine code to the EnvioRelatorios endpoint, which
        /// builds and e-mails the reports.
        /// </summary>
        public void MonitorarRotinasAutomaticasEnvioRelatorios(int codRotinasAutomaticasEnvioRelatorios)
        {
            try
            {
                Conn conn = new Conn(true, true);

                // Only the first configured database is consulted. With an empty list, the job
                // finishes without a request.
                if (conn != null && conn.connection.DataBase != null && conn.connection.DataBase.Count > 0)
                {
                    var dataBase = conn.connection.DataBase.FirstOrDefault();
                    //Como está usando o Banco Instanciado o código sempre será 1000 o que o faz executar nos bancos de clientes mesmo com a opção desativada. Adicionando esse if impede isso.
                    if (dataBase.CodigoCliente != (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
                    {
                        // Reports are sent only while PNEnvioEmailAutomaticoRelatorios is active,
                        // and this is checked before any routine lookup.
                        DataBaseEntities db = new DataBaseEntities(true);

                        //Parametros de Validação para inserir tarefa
                        if (!db.ConfGeral.PlanoAtivo(ModuloMenu.PNEnvioEmailAutomaticoRelatorios))
                            return;

                        // Routines without a matching token row are excluded by the join. If none
                        // are left, url is null and nothing is posted.
                        var urlComunicacao = from rot in db.TAB_RotinasAutomaticas
                                             join tok in db.TAB_TokenAPI
                                             on rot.CodTokenAPI equals tok.Cod
                                             select new { rot.UrlComunicacao, tok.Token };

                        var url = urlComunicacao.FirstOrDefault();

                        if (url != null)
                        {
                            Util.API.Comunicacao comunicacao = new Util.API.Comunicacao(url.UrlComunicacao, "api/RotinasAutomaticas/EnvioRelatorios", "");
                            //Como a maioria dos métodos depende do token colocar nesta camada evitará repetição de código
                            comunicacao.asAuthenticationHeaderValue("Bearer", url.Token);
                            comunicacao.asTimeOut(30 * 60);
                            // The code travels as a bare JSON number, so 21 becomes "21".
                            string jsonContent = JsonConvert.SerializeObject(codRotinasAutomaticasEnvioRelatorios);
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
