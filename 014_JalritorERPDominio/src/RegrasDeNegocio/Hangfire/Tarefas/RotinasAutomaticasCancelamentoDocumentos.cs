/*
 * Sends a document cancellation configuration code to a remote API, but only when the current
 * database is not the fixed managing client and the cancellation module is active in its plan. The
 * routine URL and token are read from the database, and the code is posted as JSON with a bearer
 * token. Any exception is swallowed, so the caller never learns of a failure or a skipped send.
 */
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
    public class RotinasAutomaticasCancelamentoDocumentos
    {
        public void MonitorarRotinasAutomaticasCancelamentoDocumentos(int codConfiguracaoCancelamentoDocumentos)
        {
            try
            {
                // obter conexões
                var conexoes = new Conn(true, true);
                // If the database list is null or empty, nothing is sent.
                if (conexoes != null && conexoes.connection.DataBase != null && conexoes.connection.DataBase.Any())
                {
                    // Only the first database entry decides whether this is the managing client.
                    var conexao = conexoes.connection.DataBase.FirstOrDefault();
                    if (conexao.CodigoCliente != (int)EnumCodigoClienteFixo.EmpresaJalvoTro) // ID de segurança para o banco de dados gerenciador
                    {
                        var daBase = new DataBaseEntities(true);
                        // Returning here skips the routine and token lookup entirely.
                        if (!daBase.ConfGeral.PlanoAtivo(ModuloMenuEnum.ModuloMenu.CancelamentoDeDocumentos)) return;
                        // The join keeps only routines that have a matching token row; with no
                        // ordering, FirstOrDefault takes whichever pair the query returns first,
                        // and no pair means nothing is posted.
                        var rotinasAutomaticas = from rot in daBase.TAB_RotinasAutomaticas
                                                 join tok in daBase.TAB_TokenAPI on rot.CodTokenAPI equals tok.Cod
                                                 select new { rot.UrlComunicacao, tok.Token };
                        var dadosTokenAPI = rotinasAutomaticas.FirstOrDefault();
                        if (dadosTokenAPI != null)
                        {
                            var comunicacao = new Comunicacao(dadosTokenAPI.UrlComunicacao, "api/RotinasAutomaticas/CancelamentoDocumentos");
                            comunicacao.asAuthenticationHeaderValue("Bearer", dadosTokenAPI.Token);
                            comunicacao.asTimeOut(30 * 60); //deixei alto pois como roda em um processo retorna mais rapido em caso de erro
                            // The integer becomes a bare JSON number, e.g. 12 is sent as the body
                            // 12.
                            var conteudo = Newtonsoft.Json.JsonConvert.SerializeObject(codConfiguracaoCancelamentoDocumentos);
                            // The call's result is not used, so the API's response is never
                            // checked here.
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
