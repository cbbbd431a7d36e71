/*
 * Hangfire job that asks an external API to run the card-reconciliation routine for one routine
 * code. It opens a connection, leaves when the first database's client code equals the fixed code
 * in EnumCodigoClienteFixo, and needs at least one of three plans to be active. It then reads the
 * first routine URL joined to its API token and posts the code to
 * api/RotinasAutomaticas/ConciliadoraCartoes with a Bearer header. Any exception ends the job
 * silently.
 */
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
    public class RotinasAutomaticasConciliadoraCartoes
    {
        public void MonitorarRotinasAutomaticasConciliadoraCartoes(int codRotina)
        {
            // Both catches are empty, so a failing connection, query or post leaves no trace and
            // the job ends normally.
            try
            {
                Conn conn = new Conn(true, true);

                // Only the first database in the connection is examined, and an empty list skips
                // all work.
                if (conn != null && conn.connection.DataBase != null && conn.connection.DataBase.Count > 0)
                {
                    var dataBase = conn.connection.DataBase.FirstOrDefault();
                    //Como está usando o Banco Instanciado o código sempre será 1000 o que o faz executar nos bancos de clientes mesmo com a opção desativada. Adicionando esse if impede isso.
                    if (dataBase.CodigoCliente != (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
                    {
                        DataBaseEntities db = new DataBaseEntities(true);

                        //Parametros de Validação para inserir tarefa
                        if (!db.ConfGeral.PlanoAtivo(ModuloMenu.PNPreVendasComanda) &&
                            !db.ConfGeral.PlanoAtivo(ModuloMenu.PNPreVendaSeparacaoVolumes) &&
                            !db.ConfGeral.PlanoAtivo(ModuloMenu.PNConciliaCartaoUsuario))
                            return;

                        // The inner join drops routines whose CodTokenAPI has no matching
                        // TAB_TokenAPI row. The query runs only at FirstOrDefault, and with no
                        // OrderBy the row picked among several is up to the database.
                        var urlComunicacao = from rot in db.TAB_RotinasAutomaticas
                                             join tok in db.TAB_TokenAPI
                                             on rot.CodTokenAPI equals tok.Cod
                                             select new { rot.UrlComunicacao, tok.Token };

                        var url = urlComunicacao.FirstOrDefault();

                        if (url != null)
                        {
                            Util.API.Comunicacao comunicacao = new Util.API.Comunicacao(url.UrlComunicacao, "api/RotinasAutomaticas/ConciliadoraCartoes", "");
                            //Como a maioria dos métodos depende do token colocar nesta camada evitará repetição de código
                            comunicacao.asAuthenticationHeaderValue("Bearer", url.Token);
                            // 30 * 60 passes 1800 to asTimeOut.
                            comunicacao.asTimeOut(30 * 60);
                            // An int serializes to a bare JSON number, so a code of 42 is sent as
                            // the body 42.
                            string jsonContent = JsonConvert.SerializeObject(codRotina);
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
