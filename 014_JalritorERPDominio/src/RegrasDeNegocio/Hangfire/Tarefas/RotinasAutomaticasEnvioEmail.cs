/*
 * Forwards an e-mail sending payload from a background task to a remote API. It opens Conn, reads
 * the first database entry and skips the fixed client code. The send goes ahead if at least one of
 * the API, Atacado, Raizen or ABD module plans is active. It then takes the first routine joined
 * to its token and posts the payload as JSON to the EnvioEmail endpoint with a bearer token and a
 * timeout of 1800. Any exception, business rule or otherwise, is caught and dropped without a
 * trace.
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
    public class RotinasAutomaticasEnvioEmail
    {
        public void MonitorarRotinasAutomaticasEnvioEmail(MV_EnvioEmail mv_EnvioEmail)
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

                        // This returns only when all four plans are inactive, so one active module
                        // is enough to send.
                        if (!db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.API) &&
                            !db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.Atacado) &&
                            !db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.Raizen) &&
                            !db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.ABD))
                            return;

                        // This uses the first routine row that has a matching token, and when none
                        // exists nothing is posted.
                        var CfgTokenApi = (from rot in db.TAB_RotinasAutomaticas
                                           join tok in db.TAB_TokenAPI on rot.CodTokenAPI equals tok.Cod
                                           select new
                                           {
                                               URLComunicacao = rot.UrlComunicacao,
                                               Token = tok.Token
                                           }).FirstOrDefault();

                        if (CfgTokenApi != null)
                        {
                            var comunicacao = new Comunicacao(CfgTokenApi.URLComunicacao, "api/RotinasAutomaticas/EnvioEmail", "");

                            comunicacao.asAuthenticationHeaderValue("Bearer", CfgTokenApi.Token);
                            // The unit of 1800 depends on Comunicacao.asTimeOut.
                            comunicacao.asTimeOut(1800);

                            var request = JsonConvert.SerializeObject(mv_EnvioEmail);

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
