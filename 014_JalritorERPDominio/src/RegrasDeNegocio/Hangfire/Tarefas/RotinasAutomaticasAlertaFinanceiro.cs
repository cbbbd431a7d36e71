/*
 * Forwards a financial alert payload from a background task to a remote API. It opens Conn, takes
 * the first database entry, and skips the fixed client code. Next it returns unless the API module
 * plan is active. It then takes the first routine joined to its token and posts the payload as
 * JSON with a bearer token and a timeout of 1800. Every exception is caught and dropped, so the
 * task itself never reports a failure.
 */
using System;
using System.Linq;
using AtualizacaoDataBase.Enumerados;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Web;
using Jalritor.Util.API;
using Hangfire;
using System.Security.Cryptography;
using Newtonsoft.Json.Linq;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas
{
    public class RotinasAutomaticasAlertaFinanceiro
    {
        public void MonitorarRotinasAutomaticasEnvioAlertaFinanceiro(MV_AlertaFinanceiro mv_AlertaFinanceiro)
        {
            try
            {
                var repository = new Conn(true, true);
                if (repository != null &&
                    repository.connection.DataBase != null &&
                    repository.connection.DataBase.Count > 0)
                {
                    var clienteInfo = repository.connection.DataBase.FirstOrDefault();

                    // The fixed client code is excluded from sending.
                    if (clienteInfo.CodigoCliente != (int)EnumCodigoClienteFixo.EmpresaJalvoTro)
                    {
                        var db = new DataBaseEntities(true);

                        // When the API module plan is inactive, nothing is sent.
                        if (!db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.API)) return;

                        // This is the first routine row whose CodTokenAPI matches a token, or null
                        // when there is none, in which case nothing is posted.
                        var CfgTokenApi = (from rot in db.TAB_RotinasAutomaticas
                                           join tok in db.TAB_TokenAPI on rot.CodTokenAPI equals tok.Cod
                                           select new
                                           {
                                               URLComunicacao = rot.UrlComunicacao,
                                               Token = tok.Token
                                           }).FirstOrDefault();

                        if (CfgTokenApi != null)
                        {
                            var comunicacao = new Comunicacao(CfgTokenApi.URLComunicacao, "api/RotinasAutomaticas/AlertaFinanceiro", "");

                            comunicacao.asAuthenticationHeaderValue("Bearer", CfgTokenApi.Token);
                            // The unit of 1800 depends on Comunicacao.asTimeOut.
                            comunicacao.asTimeOut(1800);

                            var request = JsonConvert.SerializeObject(mv_AlertaFinanceiro);

                            var response = comunicacao.PostJsonAsync(request, null);
                        }
                    }
                }

            }
            catch (RegraDeNegocioException) { }
            catch (Exception) { }
        }
    }
}
