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
    public class RotinasAutomaticasEnvioXmlAcode
    {
        /// <summary>
        /// Hangfire job entry. It only forwards codRotina to the automation service's EnvioXmlAcode
        /// endpoint, and the routine itself runs there.
        /// </summary>
        public void MonitorarRotinasAutomaticasEnvioXmlAcode(int codRotina)
        {
            try
            {
                Conn conn = new Conn(true, true);

                // Only the first entry of conn.connection.DataBase is checked. An empty list sends
                // nothing.
                if (conn != null && conn.connection.DataBase != null && conn.connection.DataBase.Count > 0)
                {
                    var dataBase = conn.connection.DataBase.FirstOrDefault();
                    //Como está usando o Banco Instanciado o código sempre será 1000 o que o faz executar nos bancos de clientes mesmo com a opção desativada. Adicionando esse if impede isso.
                    if (dataBase.CodigoCliente != (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
                    {
                        // Returns before any further query while PNAtualizarAcodeAutomaticamente
                        // is off.
                        DataBaseEntities db = new DataBaseEntities(true);

                        //Parametros de Validação para inserir tarefa
                        if (!db.ConfGeral.PlanoAtivo(ModuloMenu.PNAtualizarAcodeAutomaticamente))
                            return;

                        // The inner join drops routines whose CodTokenAPI has no token row. If
                        // none remain, url is null and nothing is posted.
                        var urlComunicacao = from rot in db.TAB_RotinasAutomaticas
                                         join tok in db.TAB_TokenAPI
                                         on rot.CodTokenAPI equals tok.Cod
                                         select new { rot.UrlComunicacao, tok.Token };

                        var url = urlComunicacao.FirstOrDefault();

                        if (url != null)
                        {

                            Util.API.Comunicacao comunicacao = new Util.API.Comunicacao(url.UrlComunicacao, "api/RotinasAutomaticas/EnvioXmlAcode", "");
                            //Como a maioria dos métodos depende do token colocar nesta camada evitará repetição de código
                            comunicacao.asAuthenticationHeaderValue("Bearer", url.Token);
                            comunicacao.asTimeOut(30 * 60);
                            // An int serializes as a bare JSON number, so 42 becomes "42" and not
                            // an object.
                            string jsonContent = JsonConvert.SerializeObject(codRotina);
                            comunicacao.PostJsonAsync(jsonContent, null);
                        }
                    }
                }
            }
            catch (RegraDeNegocioException){ }
            catch (Exception){ }
        }
    }
}
