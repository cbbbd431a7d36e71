using System;
using System.Linq;
using AtualizacaoDataBase.Enumerados;
using Evvavex.Util;
using Newtonsoft.Json;
using Jalritor.ERP.Dominio.EnviarEmail;
using Jalritor.ERP.Dominio.RegrasDeNegocio.AppPortalCFGeral;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Autenticacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Configuracoes.RotinasAutomaticas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Notificacoes.Alertas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pcp.OrdemProducao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Seguranca.Criptografia;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Seguranca.Usuarios;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.Repositorio.Utilitarios;
using Jalritor.Integracoes.AlertaEstoqueMinimo;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Seguranca.Funcoes;
using Jalritor.ERP.Dominio.RalsarexRoyalties.Servicos;
using Jalritor.ERP.Dominio.RalsarexRoyalties.Enumeradores;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Contabilidade.SpedFiscal.Registros.Bloco0.Globais.Especificacoes;
using System.Web;
using Jalritor.Util.API;
using Hangfire;
using System.Security.Cryptography;
using Newtonsoft.Json.Linq;
using Jalritor.ERP.Dominio.Comercial.Enumeradores;
using Jalritor.ERP.Dominio.Util;
using Jalritor.ERP.Dominio.Integracoes.ParcelamentoTran.Servicos;
using Jalritor.ERP.Dominio.Integracoes.ParcelamentoTran.Enumeradores;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ControladoriaFiscalPlus.Relatorios;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Integracoes.SEFAZ.RetornoNFe;
using Jalritor.ERP.Dominio.Contabilidade.Enumeradores;
using Jalritor.ERP.Dominio.Modulos.Comercial.FilajobSmartbox;
using Jalritor.ERP.Dominio.Responses;
using Jalritor.ERP.Dominio.Integracoes.SpeedyMail.Enumeradores;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Comercial.Atacado.Servicos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ControladoriaFiscalPlus.OperacoesFiscais;
using Jalritor.ERP.Dominio.UF;
using Jalritor.ERP.Dominio.DTOs;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas.Contatos.Enumeradores;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas.Empresas;
using Jalritor.ERP.Dominio.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas
{
    /// <summary>
    /// Hangfire job that forwards one financial-alert routine to the company's web API.
    /// </summary>
    public class RotinasAutomaticasAlertaFinanceiro
    {
        /// <summary>
        /// Every exception is caught and discarded, so the job always ends normally, even when
        /// nothing was sent.
        /// </summary>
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

                    // Nothing is sent when the client code is 1000.
                    if (clienteInfo.CodigoCliente != 1000)
                    {
                        var db = new DataBaseEntities(true);

                        // Unlike the e-mail routine, this one needs the API plan itself, and the
                        // other plans are not enough.
                        if (!db.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.API)) return;

                        // Uses the first routine row joined to its token. If none exists, nothing
                        // is sent.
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
                            comunicacao.asTimeOut(1800);

                            // The whole model becomes the JSON body, including the company list,
                            // which is empty rather than null by default.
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
