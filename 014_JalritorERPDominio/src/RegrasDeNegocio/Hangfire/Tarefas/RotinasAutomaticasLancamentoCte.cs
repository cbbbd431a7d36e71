/*
 * Hangfire job that forwards one CTe launch code to the routines API at api/LancamentoCte. It uses
 * the same client-code guard as the other routine jobs, but it is gated only by the
 * CadastroRotinasAutomaticas plan. It reads just the URL of the first TAB_RotinasAutomaticas row,
 * with no token join, and it sends neither an authorization header nor a custom timeout.
 * Exceptions are swallowed.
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
    public class RotinasAutomaticasLancamentoCte
    {
        public void MonitorarRotinasAutomaticasLancamentoCte(int codLancamentoCte)
        {
            try
            {
                Conn conn = new Conn(true, true);


                // Only the first configured database is checked, and an empty list means nothing
                // is sent.
                if (conn != null && conn.connection.DataBase != null && conn.connection.DataBase.Count > 0)
                {
                    var dataBase = conn.connection.DataBase.FirstOrDefault();
                    //Como está usando o Banco Instanciado o código sempre será 1000 o que o faz executar nos bancos de clientes mesmo com a opção desativada. Adicionando esse if impede isso.
                    if (dataBase.CodigoCliente != (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
                    {
                        DataBaseEntities db = new DataBaseEntities(true);

                        //Parametros de Validação para inserir tarefa
                        if (!db.ConfGeral.PlanoAtivo(ModuloMenu.CadastroRotinasAutomaticas))
                            return;

                        // No token table is involved here, so a routine row counts even without a
                        // matching TAB_TokenAPI entry.
                        string urlComunicacao = db.TAB_RotinasAutomaticas.Select(x => x.UrlComunicacao).FirstOrDefault();

                        // A null, empty or blank URL skips the post entirely.
                        if (!string.IsNullOrWhiteSpace(urlComunicacao))
                        {
                            Util.API.Comunicacao comunicacao = new Util.API.Comunicacao(urlComunicacao, "api/LancamentoCte", "");
                            // The int becomes a bare JSON number, so 7 is posted as 7.
                            string jsonContent = JsonConvert.SerializeObject(codLancamentoCte);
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
