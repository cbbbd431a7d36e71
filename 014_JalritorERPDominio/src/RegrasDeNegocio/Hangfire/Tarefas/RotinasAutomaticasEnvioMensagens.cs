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
    public class RotinasAutomaticasEnvioMensagens
    {
        /// <summary>
        /// Hangfire job entry. It forwards the routine code to the automation service's
        /// EnvioMensagens endpoint, which does the actual sending.
        /// </summary>
        public void MonitorarRotinasAutomaticasEnvioMensagens(int codRotinasAutomaticasEnvioMensagens)
        {
            try
            {
                Conn conn = new Conn(true, true);

                // Only the first configured database is looked at. With none, the job ends without
                // calling anything.
                if (conn != null && conn.connection.DataBase != null && conn.connection.DataBase.Count > 0)
                {
                    var dataBase = conn.connection.DataBase.FirstOrDefault();
                    //Como está usando o Banco Instanciado o código sempre será 1000 o que o faz executar nos bancos de clientes mesmo com a opção desativada. Adicionando esse if impede isso.
                    if (dataBase.CodigoCliente != (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
                    {
                        // Messages go out only while PNEnvioMensagensAutomatica is active, and
                        // that check runs before the routine lookup.
                        DataBaseEntities db = new DataBaseEntities(true);

                        //Parametros de Validação para inserir tarefa
                        if (!db.ConfGeral.PlanoAtivo(ModuloMenu.PNEnvioMensagensAutomatica))
                            return;

                        // A routine row needs a matching token row. Without one, url is null and
                        // the post is skipped.
                        var urlComunicacao = from rot in db.TAB_RotinasAutomaticas
                                             join tok in db.TAB_TokenAPI
                                             on rot.CodTokenAPI equals tok.Cod
                                             select new { rot.UrlComunicacao, tok.Token };

                        var url = urlComunicacao.FirstOrDefault();

                        if (url != null)
                        {
                            Util.API.Comunicacao comunicacao = new Util.API.Comunicacao(url.UrlComunicacao, "api/RotinasAutomaticas/EnvioMensagens", "");
                            //Como a maioria dos métodos depende do token colocar nesta camada evitará repetição de código
                            comunicacao.asAuthenticationHeaderValue("Bearer", url.Token);
                            comunicacao.asTimeOut(30 * 60);
                            // The code is sent as a plain JSON number, so 7 becomes "7".
                            string jsonContent = JsonConvert.SerializeObject(codRotinasAutomaticasEnvioMensagens);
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
