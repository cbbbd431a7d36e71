/*
 * Serves read-only HTTP GET endpoints that export a reseller's distributor, invoice, billing,
 * stock, client and sales-order data to several supplier integrations, each under its own route
 * prefix. Every action runs the same sequence: SetaTipoApi picks the integration from the request
 * path, ValidaRequisicaoApi checks the request for that integration, ValidaParametros checks
 * codi_rev and the dates, and CarregaVariaveis opens the database context. A per-integration
 * branch then builds the result through a builder call followed by Json(). In two integrations,
 * the session user's CodigoCliente decides between that builder and a raw SQL query run through
 * RetornaJsonConsulta. A null result becomes an empty list or a text notice; business-rule errors
 * become 400 responses and any other exception a 500.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Entity;
using System.Globalization;
using System.Linq;
using System.Net.Http;
using System.Web.Http;
using System.Web.Http.Results;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.ERP.Dominio.ApiControllers.IntegracaoFornecedoresAgrotoxicos;
using Jalritor.ERP.Dominio.Integracoes.Implanta;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.IntegracaoFornecedoresAgrotoxicos
{
    [RoutePrefix("api")]
    public class ImplantaController : ApiController
    {
        /// <summary>
        /// These are the action kinds ValidaParametros checks. sendDistributor and sendCli require
        /// only codi_rev, while the other four also require a start and end date in the right
        /// order.
        /// </summary>
        public enum ApiConsulta
        {
            sendDistributor,
            sendInvoice,
            sendBilling,
            sendStock,
            sendCli,
            sendSalesOrder
        }

        /// <summary>
        /// Checks each request against the integration held in _tipoAPI. It is built once in the
        /// constructor and reused by every action.
        /// </summary>
        private readonly ValidaRequisicaoApi requisicaoApi;
        /// <summary>
        /// Created lazily by CarregaVariaveis, so it stays null until a request has passed
        /// validation. Any branch reading SessionUser or running SQL depends on that call having
        /// happened.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Set from the URL by SetaTipoApi at the start of each action; validation and all later
        /// branching read it.
        /// </summary>
        private TipoAPI _tipoAPI;

        private ImplantaController()
        {
            requisicaoApi = new ValidaRequisicaoApi();
        }

        [HttpGet]
        [Route("corteva/sendDistributor/{codi_rev?}")]
        [Route("ihara/sendDistributor/{codi_rev?}")]
        [Route("basf/sendDistributor/{codi_rev?}")]
        [Route("ralsarex/sendDistributor/{codi_rev?}")]
        [Route("upl/sendDistributor/{codi_rev?}")]
        [Route("fmc/sendDistributor/{codi_rev?}")]
        [Route("sumitomochemical/agricola/sendDistributor/{codi_rev?}")]
        [Route("sumitomochemical/pastagem/sendDistributor/{codi_rev?}")]
        public IHttpActionResult RetornaEmpresas(string codi_rev = null)
        {
            try
            {
                // Must run before Validar, which receives _tipoAPI. If no known name appears in
                // the path, the field keeps the value it already held.
                SetaTipoApi();

                requisicaoApi.Validar(Request, _tipoAPI);

                // A missing codi_rev yields a message, which the RegraDeNegocioException catch
                // below turns into a 400.
                var mensagem = ValidaParametros(ApiConsulta.sendDistributor, codi_rev);
                if (!string.IsNullOrEmpty(mensagem))
                {
                    throw new RegraDeNegocioException(mensagem);
                }

                CarregaVariaveis();
                string sql = "";
                object listaJasonRetorno;

                if(_tipoAPI == TipoAPI.Integracao_Corteva)
                {
                    // A session user with this one CodigoCliente value gets the builder output.
                    // Every other user gets rows read by raw SQL from the export table.
                    if (_db.SessionUser.CodigoCliente == 12327)
                    {
                        listaJasonRetorno = Corteva.Distributor(codi_rev).Json();
                    }
                    else
                    {
                        // CodigoRevendaSeguro runs before concatenation. A codi_rev that is not an
                        // integer therefore raises RegraDeNegocioException and ends as a 400
                        // instead of reaching the query.
                        sql = "SELECT * FROM corteva_DISTRIBUTOR WHERE codi_rev = " + CodigoRevendaSeguro(codi_rev) + " ";
                        listaJasonRetorno = RetornaJsonConsulta(sql);
                    }
                } 
                else if(_tipoAPI == TipoAPI.Integracao_Ihara)
                {
                    listaJasonRetorno = Ihara.Distributor(codi_rev).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_Basf)
                {
                    // Same builder-or-SQL split as the first integration, keyed on a different
                    // CodigoCliente value.
                    if(_db.SessionUser.CodigoCliente == 23558)
                    {
                        listaJasonRetorno = Basf.Distributor(codi_rev).Json();
                    }
                    else
                    {
                        sql = "SELECT * FROM Basf.BASF_DISTRIBUTOR WHERE codi_rev = " + CodigoRevendaSeguro(codi_rev) + " ";
                        listaJasonRetorno = RetornaJsonConsulta(sql);
                    }
                }
                else if (_tipoAPI == TipoAPI.Integracao_Ralsarex)
                {
                    listaJasonRetorno = Ralsarex.Distributor(codi_rev).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_UPL)
                {
                    listaJasonRetorno = Upl.Distributor(codi_rev).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_FMC)
                {
                    listaJasonRetorno = Fmc.Distributor(codi_rev).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_Sumitomo_Chemical_Agricola)
                {
                    listaJasonRetorno = SumitomoChemicalAgricola.Distributor(codi_rev).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_Sumitomo_Chemical_Pastagem)
                {
                    listaJasonRetorno = SumitomoChemicalPastagem.Distributor(codi_rev).Json();
                }
                else
                {
                    // Reached when _tipoAPI matches no branch of this action. As a generic
                    // exception, it surfaces through the catch below as a 500.
                    throw new NotImplementedException();
                }

                // An empty result becomes an empty JSON list for Ralsarex, Corteva, UPL and both
                // Sumitomo routes, and a text notice for the others.
                if (listaJasonRetorno == null) 
                {
                    if(_tipoAPI == TipoAPI.Integracao_Ralsarex || _tipoAPI == TipoAPI.Integracao_Corteva || _tipoAPI == TipoAPI.Integracao_UPL || _tipoAPI == TipoAPI.Integracao_Sumitomo_Chemical_Agricola || _tipoAPI == TipoAPI.Integracao_Sumitomo_Chemical_Pastagem)
                        listaJasonRetorno = new List<object>();
                    else
                        listaJasonRetorno = "Nenhum registro foi encontrado com os filtros informados.";
                }

                return Ok(listaJasonRetorno);
            }
            catch (RegraDeNegocioException e)
            {
                // Parameter, validation and code-parsing failures return 400 with the message
                // text, which may hold several concatenated sentences.
                return BadRequest(e.Message);
            }
            catch (Exception e) 
            {
                // Any other exception returns 500 with its InnerException as the error content.
                return InternalServerError(e.InnerException);
            }
        }

        /// <summary>
        /// All three segments are optional in the route template, but ValidaParametros rejects a
        /// call that omits codi_rev or either date.
        /// </summary>
        [HttpGet]
        [Route("corteva/sendInvoice/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("ihara/sendInvoice/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("basf/sendInvoice/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("ralsarex/sendInvoice/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("upl/sendInvoice/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("fmc/sendInvoice/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("sumitomochemical/agricola/sendInvoice/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("sumitomochemical/pastagem/sendInvoice/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        public IHttpActionResult RetornaNotas(
                                              string   codi_rev  = null,
                                              DateTime? dataInicial = null, 
                                              DateTime? dataFinal = null)
        {
            try
            {
                SetaTipoApi();

                requisicaoApi.Validar(Request, _tipoAPI);

                var mensagem = ValidaParametros(ApiConsulta.sendInvoice, codi_rev, dataInicial, dataFinal);
                if (!string.IsNullOrEmpty(mensagem))
                {
                    throw new RegraDeNegocioException(mensagem);
                }

                CarregaVariaveis();
                string sql = "";
                object listaJasonRetorno;

                if (_tipoAPI == TipoAPI.Integracao_Corteva)
                {
                    if(_db.SessionUser.CodigoCliente == 12327)
                    {
                        listaJasonRetorno = Corteva.Invoice(codi_rev, dataInicial, dataFinal).Json();
                    }
                    else
                    {
                        // CONVERT style 103 reads the text as dd/mm/yyyy, so FormatHelper.Data has
                        // to produce that layout. Both bounds are inclusive on data_filtro.
                        sql = @"SELECT * FROM corteva_INVOICE_INVOICEITEM WHERE codi_rev = " + CodigoRevendaSeguro(codi_rev) + @"
                                AND data_filtro >= CONVERT(date, '" + Evvavex.Util.FormatHelper.Data(dataInicial) + @"', 103)
                                AND data_filtro <= CONVERT(date, '" + Evvavex.Util.FormatHelper.Data(dataFinal) + @"', 103)";

                        listaJasonRetorno = RetornaJsonConsulta(sql);
                    }
                    
                }
                else if (_tipoAPI == TipoAPI.Integracao_Ihara)
                {
                    listaJasonRetorno =  Ihara.Invoice(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_Basf)
                {
                    if(_db.SessionUser.CodigoCliente == 23558)
                    {
                        listaJasonRetorno = Basf.Invoice(codi_rev, dataInicial, dataFinal).Json();
                    }
                    else
                    {
                        // This table filters on data_ven instead of data_filtro.
                        // RetornaJsonConsulta removes only data_filtro, so data_ven stays in the
                        // exported rows.
                        sql = @"SELECT * FROM Basf.BASF_INVOICE_INVOICEITEM WHERE codi_rev = " + CodigoRevendaSeguro(codi_rev) + @"
                                AND data_ven >= CONVERT(date, '" + Evvavex.Util.FormatHelper.Data(dataInicial) + @"', 103)
                                AND data_ven <= CONVERT(date, '" + Evvavex.Util.FormatHelper.Data(dataFinal) + @"', 103)";

                        listaJasonRetorno = RetornaJsonConsulta(sql);
                    }
                }
                else if (_tipoAPI == TipoAPI.Integracao_Ralsarex)
                {
                    listaJasonRetorno = Ralsarex.Invoice(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_UPL)
                {
                    listaJasonRetorno = Upl.Invoice(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_FMC)
                {
                    listaJasonRetorno = Fmc.Invoice(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_Sumitomo_Chemical_Agricola)
                {
                    listaJasonRetorno = SumitomoChemicalAgricola.Invoice(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_Sumitomo_Chemical_Pastagem)
                {
                    listaJasonRetorno = SumitomoChemicalPastagem.Invoice(codi_rev, dataInicial, dataFinal).Json();
                }
                else
                {
                    throw new NotImplementedException();
                }

                // Same empty-result mapping as in RetornaEmpresas.
                if (listaJasonRetorno == null) 
                {
                    if(_tipoAPI == TipoAPI.Integracao_Ralsarex || _tipoAPI == TipoAPI.Integracao_Corteva || _tipoAPI == TipoAPI.Integracao_UPL || _tipoAPI == TipoAPI.Integracao_Sumitomo_Chemical_Agricola || _tipoAPI == TipoAPI.Integracao_Sumitomo_Chemical_Pastagem)
                        listaJasonRetorno = new List<object>();
                    else
                        listaJasonRetorno = "Nenhum registro foi encontrado com os filtros informados.";
                }

                return Ok(listaJasonRetorno);
            }
            catch (RegraDeNegocioException e)
            {
                return BadRequest(e.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e.InnerException);
            }
        }

        /// <summary>
        /// Billing exists only for Corteva, Basf, Ralsarex and FMC; the other integrations have no
        /// route here.
        /// </summary>
        [HttpGet]
        [Route("corteva/sendBilling/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("basf/sendBilling/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("ralsarex/sendBilling/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("fmc/sendBilling/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        public IHttpActionResult RetornaFaturamento(string codi_rev = null,
                                              DateTime? dataInicial = null,
                                              DateTime? dataFinal = null)
        {
            try
            {
                SetaTipoApi();

                requisicaoApi.Validar(Request, _tipoAPI);

                var mensagem = ValidaParametros(ApiConsulta.sendBilling, codi_rev, dataInicial, dataFinal);
                if (!string.IsNullOrEmpty(mensagem))
                {
                    throw new RegraDeNegocioException(mensagem);
                }


                CarregaVariaveis();
                object listaJasonRetorno;

                // No branch here consults CodigoCliente or runs raw SQL; each of the four
                // integrations goes straight to its builder.
                if (_tipoAPI == TipoAPI.Integracao_Corteva)
                {
                    listaJasonRetorno = Corteva.Billing(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_Basf)
                {
                    listaJasonRetorno = Basf.Billing(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_Ralsarex)
                {
                    listaJasonRetorno = Ralsarex.Billing(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_FMC)
                {
                    listaJasonRetorno = Fmc.Billing(codi_rev, dataInicial, dataFinal).Json();
                }
                else
                {
                    // Any _tipoAPI value outside the four billing integrations ends here as a 500.
                    throw new NotImplementedException();
                }

                if (listaJasonRetorno == null)
                {
                    // For billing, only Ralsarex and Corteva get an empty list; Basf and FMC get the
                    // text notice.
                    if (_tipoAPI == TipoAPI.Integracao_Ralsarex || _tipoAPI == TipoAPI.Integracao_Corteva)
                        listaJasonRetorno = new List<object>();
                    else
                        listaJasonRetorno = "Nenhum registro foi encontrado com os filtros informados.";
                }

                return Ok(listaJasonRetorno);
            }
            catch (RegraDeNegocioException e)
            {
                return BadRequest(e.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e.InnerException);
            }
        }

        [HttpGet]
        [Route("corteva/sendStock/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("ihara/sendStock/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("basf/sendStock/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("ralsarex/sendStock/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("upl/sendStock/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("fmc/sendStock/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("sumitomochemical/agricola/sendStock/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        [Route("sumitomochemical/pastagem/sendStock/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        public IHttpActionResult RetornaEstoque(string codi_rev = null,
                                              DateTime? dataInicial= null,
                                              DateTime? dataFinal  = null)
        {
            try
            {
                SetaTipoApi();

                requisicaoApi.Validar(Request, _tipoAPI);


                var mensagem = ValidaParametros(ApiConsulta.sendStock, codi_rev, dataInicial, dataFinal);
                if (!string.IsNullOrEmpty(mensagem))
                {
                    throw new RegraDeNegocioException(mensagem);
                }


                CarregaVariaveis();
                string sql = "";
                object listaJasonRetorno;

                if (_tipoAPI == TipoAPI.Integracao_Corteva)
                {
                    if(_db.SessionUser.CodigoCliente == 12327)
                    {
                        listaJasonRetorno = Corteva.Stock(codi_rev, dataInicial, dataFinal).Json();
                    }
                    else
                    {
                        // Stock uses the same inclusive data_filtro window and dd/mm/yyyy
                        // conversion as the invoice query.
                        sql = @"SELECT * FROM corteva_PRODUCTSTOCK WHERE codi_rev = " + CodigoRevendaSeguro(codi_rev) + @"
                                AND data_filtro >= CONVERT(date, '" + Evvavex.Util.FormatHelper.Data(dataInicial) + @"', 103)
                                AND data_filtro <= CONVERT(date, '" + Evvavex.Util.FormatHelper.Data(dataFinal) + @"', 103) ";

                        listaJasonRetorno = RetornaJsonConsulta(sql);
                    }
                    
                }
                else if (_tipoAPI == TipoAPI.Integracao_Ihara)
                {
                    listaJasonRetorno = Ihara.Stock(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_Basf)
                {
                    if(_db.SessionUser.CodigoCliente == 23558)
                    {
                        listaJasonRetorno = Basf.Stock(codi_rev, dataInicial, dataFinal).Json();
                    }
                    else
                    {
                        // date_pro is the filter column here, and unlike data_filtro it is not
                        // removed from the output.
                        sql = @"SELECT * FROM Basf.BASF_PRODUCTSTOCK WHERE codi_rev = " + CodigoRevendaSeguro(codi_rev) + @"
                                AND date_pro >= CONVERT(date, '" + Evvavex.Util.FormatHelper.Data(dataInicial) + @"', 103)
                                AND date_pro <= CONVERT(date, '" + Evvavex.Util.FormatHelper.Data(dataFinal) + @"', 103) ";

                        listaJasonRetorno = RetornaJsonConsulta(sql);
                    }
                }
                else if (_tipoAPI == TipoAPI.Integracao_Ralsarex)
                {
                    listaJasonRetorno = Ralsarex.Stock(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_UPL)
                {
                    listaJasonRetorno = Upl.Stock(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_FMC)
                {
                    listaJasonRetorno = Fmc.Stock(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_Sumitomo_Chemical_Agricola)
                {
                    listaJasonRetorno = SumitomoChemicalAgricola.Stock(codi_rev, dataInicial, dataFinal).Json();
                }
                else if (_tipoAPI == TipoAPI.Integracao_Sumitomo_Chemical_Pastagem)
                {
                    listaJasonRetorno = SumitomoChemicalPastagem.Stock(codi_rev, dataInicial, dataFinal).Json();
                }
                else
                {
                    throw new NotImplementedException();
                }

                if (listaJasonRetorno == null) 
                {
                    // Same empty-result mapping as in RetornaEmpresas.
                    if(_tipoAPI == TipoAPI.Integracao_Ralsarex || _tipoAPI == TipoAPI.Integracao_Corteva || _tipoAPI == TipoAPI.Integracao_UPL || _tipoAPI == TipoAPI.Integracao_Sumitomo_Chemical_Agricola || _tipoAPI == TipoAPI.Integracao_Sumitomo_Chemical_Pastagem)
                        listaJasonRetorno = new List<object>();
                    else
                        listaJasonRetorno = "Nenhum registro foi encontrado com os filtros informados.";
                }

                return Ok(listaJasonRetorno);
            }
            catch (RegraDeNegocioException e)
            {
                return BadRequest(e.Message);
            }
            catch (Exception e) 
            {
                return InternalServerError(e.InnerException);
            }
        }


        /// <summary>
        /// Two differently named routes share this action, one per integration. Both are keyed only
        /// by codi_rev, with no date window.
        /// </summary>
        [HttpGet]
        [Route("corteva/sendCliAndProp/{codi_rev?}")]
        [Route("basf/sendFinancialAndReceiving/{codi_rev?}")]
        public IHttpActionResult RetornaClientes(string codi_rev = null)
        {
            try
            {
                SetaTipoApi();

                requisicaoApi.Validar(Request, _tipoAPI);

                // sendCli falls under the codi_rev-only rule, so no dates are checked.
                var mensagem = ValidaParametros(ApiConsulta.sendCli, codi_rev);
                if (!string.IsNullOrEmpty(mensagem))
                {
                    throw new RegraDeNegocioException(mensagem);
                }

                CarregaVariaveis();
                string sql = "";
                object listaJasonRetorno;

                if (_tipoAPI == TipoAPI.Integracao_Corteva)
                {
                    if(_db.SessionUser.CodigoCliente == 12327)
                    {
                        listaJasonRetorno = Corteva.CliAndProp(codi_rev).Json();
                    }
                    else
                    {
                        // There is no date filter here, so every client row for the reseller code
                        // is returned.
                        sql = "SELECT * FROM corteva_CLIENT WHERE codi_rev = " + CodigoRevendaSeguro(codi_rev);
                        listaJasonRetorno = RetornaJsonConsulta(sql);
                    }
                }
                else if (_tipoAPI == TipoAPI.Integracao_Basf)
                {
                    if(_db.SessionUser.CodigoCliente == 23558)
                    {
                        listaJasonRetorno = Basf.FinancialAndReceiving(codi_rev).Json();
                    }
                    else
                    {
                        sql = "SELECT * FROM Basf.BASF_CLIENT WHERE codi_rev = " + CodigoRevendaSeguro(codi_rev);
                        listaJasonRetorno = RetornaJsonConsulta(sql);
                    }
                }
                else
                {
                    throw new NotImplementedException();
                }

                // Only the first integration gets an empty list for no rows; the other gets the
                // text notice.
                if (listaJasonRetorno == null)
                {
                    if (_tipoAPI == TipoAPI.Integracao_Corteva)
                        listaJasonRetorno = new List<object>();
                    else
                        listaJasonRetorno = "Nenhum registro foi encontrado com os filtros informados.";
                }

                return Ok(listaJasonRetorno);
            }
            catch (RegraDeNegocioException e)
            {
                return BadRequest(e.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e.InnerException);
            }
        }

        /// <summary>
        /// Sales orders exist only for Ralsarex, and an empty result is always an empty list, never
        /// the notice.
        /// </summary>
        [HttpGet]
        [Route("ralsarex/sendSalesOrder/{codi_rev?}/{dataInicial?}/{dataFinal?}")]
        public IHttpActionResult RetornaPedidos(string codi_rev = null,
                                                DateTime? dataInicial = null,
                                                DateTime? dataFinal = null)
        {
            try
            {
                SetaTipoApi();

                requisicaoApi.Validar(Request, _tipoAPI);

                var mensagem = ValidaParametros(ApiConsulta.sendSalesOrder, codi_rev, dataInicial, dataFinal);
                if (!string.IsNullOrEmpty(mensagem))
                {
                    throw new RegraDeNegocioException(mensagem);
                }

                CarregaVariaveis();

                object listaJasonRetorno;

                if (_tipoAPI == TipoAPI.Integracao_Ralsarex)
                {
                    listaJasonRetorno = Ralsarex.SalesOrder(codi_rev, dataInicial, dataFinal).Json();
                }
                else
                {
                    throw new NotImplementedException();
                }

                if(listaJasonRetorno == null) 
                    listaJasonRetorno = new List<object>();

                return Ok(listaJasonRetorno);
            }
            catch (RegraDeNegocioException e)
            {
                return BadRequest(e.Message);
            }
            catch (Exception e) 
            {
                return InternalServerError(e.InnerException);
            }
        }

        #region Auxiliares
        /// <summary>
        /// Runs the query into a DataTable named "tab", drops the data_filtro column so the
        /// WHERE-clause column is not exported, cleans one description column, and serializes the
        /// table to JSON.
        /// </summary>
        private object RetornaJsonConsulta(string sql)
        {
            DataTable dtCfop = _db.GerarTabela(sql, "tab");
            if(dtCfop.Columns["data_filtro"] != null) dtCfop.Columns.Remove("data_filtro");
            // Only one column is cleaned: desc_opr when present, otherwise desc_ven. A table
            // holding both keeps desc_ven unchanged.
            if(dtCfop.Columns.Contains("desc_opr"))
            {
                dtCfop = AjustarDescricaoCFOP(dtCfop, "desc_opr");
            }else if(dtCfop.Columns.Contains("desc_ven"))
            {
                dtCfop = AjustarDescricaoCFOP(dtCfop, "desc_ven");
            }

            return JsonHelper.SerializeDataTable(dtCfop);
        }

        /// <summary>
        /// Rewrites column i of every row in place by removing accents and special characters and
        /// turning any remaining '*' into a space. It returns the same table instance it received.
        /// </summary>
        private DataTable AjustarDescricaoCFOP(DataTable dt, string i)
        {
            foreach (DataRow row in dt.Rows)
            {
                // DataRow returns DBNull.Value rather than null for a SQL NULL, and that passes
                // this check, so null cells also go through ToString and the cleanup.
                if (row[i] != null)
                {
                    string desDescrCfop = row[i].ToString();
                    desDescrCfop = TextoHelper.RemoveAcentos(desDescrCfop);
                    desDescrCfop = TextoHelper.RemoveCaracteresEspeciais(desDescrCfop).Replace('*', ' ');
                    row[i] = desDescrCfop;
                }
            }

            return dt;
        }

        /// <summary>
        /// Parses codi_rev as a 64-bit integer with invariant culture and returns its canonical
        /// digits, so only signed integer text reaches the concatenated SQL. Example: " 007 "
        /// becomes "7" and "-5" stays "-5", while "12a" or a value beyond long's range throws
        /// RegraDeNegocioException.
        /// </summary>
        private static string CodigoRevendaSeguro(string codi_rev)
        {
            long codigo;
            if (!long.TryParse(codi_rev, NumberStyles.Integer, CultureInfo.InvariantCulture, out codigo))
                throw new RegraDeNegocioException(" O código da revenda informado é inválido. ");

            return codigo.ToString(CultureInfo.InvariantCulture);
        }


        /// <summary>
        /// Appends one sentence per problem and returns an empty string when nothing is wrong. Each
        /// action turns any non-empty result into a 400.
        /// </summary>
        public string ValidaParametros(ApiConsulta apiConsulta, string codi_rev = "", DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            string mensagem = string.Empty;

            // Null, empty and whitespace-only codes all count as missing.
            if (string.IsNullOrWhiteSpace(codi_rev))
                mensagem += " O código da revenda não foi informado. Por favor, forneça o código para continuar. ";

            switch (apiConsulta)
            {
                case ApiConsulta.sendBilling:
                case ApiConsulta.sendStock:
                case ApiConsulta.sendInvoice:
                case ApiConsulta.sendSalesOrder:
                    if (!dataInicial.HasValue)
                        mensagem += " A data de início não foi informada. Por favor, forneça a data para prosseguir. ";
                    if (!dataFinal.HasValue) 
                        mensagem += " A data de término não foi informada. Por favor, forneça a data para prosseguir. ";

                    // When both dates exist and the start is after the end, the message is
                    // replaced rather than appended, which discards a missing-code sentence.
                    // Example: an empty codi_rev with 10/05 to 01/05 returns only the date-order
                    // sentence.
                    if (dataInicial != null && dataFinal != null)
                        if (dataInicial > dataFinal)
                            mensagem = " A data de início é maior que a data de término. Por favor, ajuste as datas para continuar. ";
                    // sendDistributor and sendCli have no case here, so they leave the switch with
                    // only the codi_rev check applied.
                    break;
            }

            return mensagem;
        }

        /// <summary>
        /// Creates the context on first use and reuses it for the rest of this controller
        /// instance's life.
        /// </summary>
        private void CarregaVariaveis()
        {
            if (_db == null)
                _db = new DataBaseEntities();
        }

        private void SetaTipoApi()
        {
            // The whole lowercased path is searched, including the codi_rev and date segments. The
            // first name matched in the order below wins.
            string path = Request.RequestUri.AbsolutePath.ToLower();

            if (path.Contains("corteva"))
            {
                _tipoAPI = TipoAPI.Integracao_Corteva;
            }
            else if (path.Contains("ihara"))
            {
                _tipoAPI = TipoAPI.Integracao_Ihara;
            }
            else if (path.Contains("basf"))
            {
                _tipoAPI = TipoAPI.Integracao_Basf;
            }
            else if (path.Contains("ralsarex"))
            {
                _tipoAPI = TipoAPI.Integracao_Ralsarex;
            }
            else if (path.Contains("upl"))
            {
                _tipoAPI = TipoAPI.Integracao_UPL;
            }
            else if (path.Contains("fmc"))
            {
                _tipoAPI = TipoAPI.Integracao_FMC;
            }
            else if (path.Contains("sumitomochemical"))
            {
                // Under sumitomochemical the sub-path picks the variant. If neither agricola nor
                // pastagem appears, _tipoAPI is left unchanged.
                if (path.ToLower().Contains("agricola"))
                {
                    _tipoAPI = TipoAPI.Integracao_Sumitomo_Chemical_Agricola;
                }
                else if (path.Contains("pastagem"))
                {
                    _tipoAPI = TipoAPI.Integracao_Sumitomo_Chemical_Pastagem;
                }
            }
        }
        #endregion
    }
}
