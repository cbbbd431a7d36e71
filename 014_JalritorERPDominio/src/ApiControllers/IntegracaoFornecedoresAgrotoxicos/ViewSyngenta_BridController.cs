/*
 * Serves a GET endpoint that returns a reseller's product stock records for a date range as JSON.
 * SetaTipoApi first picks the integration type from the URL path. ValidaRequisicaoApi then checks
 * the request header, and ValidaParametros checks the inputs. Only after both pass is the database
 * context created, the SQL query built and run, and its DataTable cleaned and serialized by
 * RetornaJsonConsulta. Any exception, including a validation failure, ends as a 500 response
 * carrying the inner exception when one exists.
 */
using System;
using System.Linq;
using System.Web.Http;
using System.Net.Http;
using Newtonsoft.Json;
using Jalritor.ERP.Dominio.Repositorio;
using System.Data;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using Evvavex.Serialization.Json;

namespace Jalritor.ERP.Dominio.ApiControllers.IntegracaoFornecedoresAgrotoxicos
{
    [RoutePrefix("api")]
    public class ViewSyngenta_BridController : ApiController
    {
        /// <summary>
        /// Created in the constructor; it checks the request header against the integration type
        /// held in _tipoAPI.
        /// </summary>
        private readonly ValidaRequisicaoApi requisicaoApi;
        /// <summary>
        /// Null until CarregaVariaveis runs, which happens only after validation passes, so a
        /// rejected request never opens a database context.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Set by SetaTipoApi from the request path; it keeps its default value when the path does
        /// not contain "syngenta".
        /// </summary>
        TipoAPI _tipoAPI;

        private ViewSyngenta_BridController()
        {
            requisicaoApi = new ValidaRequisicaoApi();
        }

        [HttpGet]
        [Route("syngenta/sendStock/{codiRev?}/{dataIni?}/{dataFim?}")]
        public IHttpActionResult RetornaEstoque(string codiRev = null, DateTime? dataIni = null, DateTime? dataFim = null)
        {            
            try
            {
                // Must run before Validar, because both the validation and the branch below read
                // _tipoAPI.
                SetaTipoApi();

                // Carrega a String de Autenticação do header.
                requisicaoApi.Validar(this.Request, _tipoAPI);

                // Verifica se os dados informados estão válidos.
                string msgRetorno = ValidaParametros(ImplantaController.ApiConsulta.sendStock, codiRev, dataIni, dataFim);
                // A non-empty message is raised as a business-rule exception, caught below and
                // returned as a 500.
                if (!string.IsNullOrEmpty(msgRetorno))
                {
                    throw new RegraDeNegocioException(msgRetorno);
                }

                CarregaVariaveis();

                string str = "";

                /// Verifica se a requisição é de Syngenta
                if (_tipoAPI == TipoAPI.Integracao_Syngenta)
                {
                    // Single quotes in codiRev are doubled so the value stays inside its SQL
                    // string literal, and codiRev cannot be blank here because ValidaParametros
                    // rejected it. CONVERT style 103 reads the text as dd/mm/yyyy, so
                    // FormatHelper.Data must produce that layout.
                    str = "SELECT 0 as Cod,codi_rev as CodEmpresas ,codi_pro as CodProdutos " +
                        " ,date_pro as Data ,lote_pro as lote,qtde_pro EstoqueAtual,EstoqueGeral " +
                        " FROM  syngenta.PRODUCTSTOCK "+
                        " WHERE codi_rev = '"+ codiRev.Replace("'", "''") + "'" +
                        " AND date_pro >= CONVERT(date, '" + FormatHelper.Data(dataIni) + "', 103) "+
                        " AND date_pro <= CONVERT(date, '" + FormatHelper.Data(dataFim) + "', 103) "; 
                    
                   
                    dynamic jsonObjects = RetornaJsonConsulta(str);
                    // A null serialization result is replaced by a plain text message, still sent
                    // with status 200.
                    return Ok(jsonObjects != null ? jsonObjects : "Nenhum registro foi encontrado com os filtros informados.");
                }
                else
                {
                    throw new NotSupportedException();
                }
              
            }
            catch (RegraDeNegocioException rex)
            {
                // Reports the inner exception when there is one, otherwise the exception itself.
                return InternalServerError(rex.InnerException ?? rex);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex.InnerException ?? ex);
            }
        }

        /// <summary>
        /// Runs the query into a DataTable named "tab" and drops the helper column data_filtro if
        /// present. It then normalizes only the first description column found, desc_opr before
        /// desc_ven, and serializes the table to JSON.
        /// </summary>
        private dynamic RetornaJsonConsulta(string sql)
        {
            DataTable dtVendas = _db.GerarTabela(sql, "tab");
            /// Remove coluna de controle do filtro DataAprovacao.
            if (dtVendas.Columns["data_filtro"] != null) dtVendas.Columns.Remove("data_filtro");

            if (dtVendas.Columns.Contains("desc_opr"))
            {
                dtVendas = AjustarDescricaoCFOP(dtVendas, "desc_opr");
            }
            else if(dtVendas.Columns.Contains("desc_ven"))
            {
                dtVendas = AjustarDescricaoCFOP(dtVendas, "desc_ven");
            }

            return JsonHelper.SerializeDataTable(dtVendas);

        }

        /// <summary>
        /// Rewrites column i in place on every row: it removes accents and special characters and
        /// turns any remaining '*' into a space. It returns the same table it received.
        /// </summary>
        private DataTable AjustarDescricaoCFOP(DataTable dt,string i)
        {
            foreach (DataRow dr in dt.Rows)
            {
                if (dr[i] != null)
                {

                    string descricao = dr[i].ToString();
                    descricao = TextoHelper.RemoveAcentos(descricao);
                    descricao = TextoHelper.RemoveCaracteresEspeciais(descricao).Replace('*', ' ');

                    dr[i] = descricao;
                }
            }

            return dt;
        }

        /// <summary>
        /// Collects every problem into one string, and an empty result means the parameters are
        /// valid. Dates are required only for sendBilling, sendStock and sendInvoice. The order
        /// check fires only when both dates exist, because a nullable comparison with a null side
        /// is false. When dataIni is later than dataFim, that message replaces any earlier ones
        /// instead of being appended.
        /// </summary>
        public string ValidaParametros(ImplantaController.ApiConsulta apiConsulta, string codiRev = "", DateTime? dataIni = null, DateTime? dataFim = null)
        {
           
            string erros = string.Empty;

            /// Informações que vem do PayLoad serão tratadas como string para evitar problemas com Request.Body
            if (string.IsNullOrWhiteSpace(codiRev)) erros += " O código da revenda não foi informado. Por favor, forneça o código para continuar. ";

            /// Caso o método for SendBilling ou SendStock, as datas serão obrigatórias.
            if (apiConsulta == ImplantaController.ApiConsulta.sendBilling || apiConsulta == ImplantaController.ApiConsulta.sendStock || apiConsulta == ImplantaController.ApiConsulta.sendInvoice)
            {
                if (dataIni == null) erros += " A data de início não foi informada. Por favor, forneça a data para prosseguir. ";
                if (dataFim == null) erros += " A data de término não foi informada. Por favor, forneça a data para prosseguir. ";

                /// Caso as datas não forem nulas, verifica se a data de início não é maior que a data final
                if (dataIni != null || dataFim != null)
                {
                    if (dataIni > dataFim)
                        erros = " A data de início é maior que a data de término. Por favor, ajuste as datas para continuar. ";
                }
            }

            return erros;
        }

        private void CarregaVariaveis()
        {
            // Creates the context lazily and keeps it for later calls on this instance.
            if (_db == null) _db = new DataBaseEntities();
        }

        private void SetaTipoApi()
        {
            // Case-sensitive substring match on the whole absolute path.
            if (this.Request.RequestUri.AbsolutePath.Contains("syngenta"))
            {
                this._tipoAPI = TipoAPI.Integracao_Syngenta;
            }
        }
    }
}
