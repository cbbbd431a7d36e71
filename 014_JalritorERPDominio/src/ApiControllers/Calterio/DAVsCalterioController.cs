/*
 * Serves two HTTP actions over DAV records, reading service orders when TipoDAV is OrdemServico
 * and pre-sales otherwise. The GET action projects either source into the shared DAV shape. It
 * then narrows the rows with a predicate built from the optional query values and, when the
 * purpose is printing, keeps only documents not yet printed or printed today. The POST action
 * stamps one document with the current time, an ECF code and an ECF operation counter, and refuses
 * a second stamp; that stamp is the DataImpressaoDAV the GET print filter reads. Business-rule
 * failures become 400 responses, and any other exception inside the try becomes 500.
 */
using LinqKit;
using Newtonsoft.Json;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Net.Http;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    /// <summary>
    /// The route prefix joins with each action route, so the list action answers at
    /// api/Calterio/DAVs.
    /// </summary>
    [RoutePrefix("api")]
    public class DAVsCalterioController : ApiController
    {
        #region GET
        /// <summary>
        /// A numeroDAV or codCliente of 0 and a null date or status each mean "no filter", while
        /// codEmpresa always restricts the rows.
        /// </summary>
        [HttpGet]
        [Route("Calterio/DAVs")]
        public IHttpActionResult GetDAVsCalterio_V1([FromUri]int codEmpresa, [FromUri]TipoDAV tipoDAV, [FromUri]FinalidadeConsulta finalidadeConsulta, [FromUri]int numeroDAV = 0, [FromUri]int codCliente = 0,
                                                                                                                [FromUri]DateTime? dataInicial = null, [FromUri]DateTime? dataFinal = null, [FromUri]int? codStatus = null)
        {
            // The filter values are gathered in one object so that every predicate lambda below
            // captures them from the same place.
            var objParam = new
            {
                codEmpresa = codEmpresa,
                numeroDAV = numeroDAV,
                codCliente = codCliente,
                dataInicial = dataInicial,
                dataFinal = dataFinal,
                codStatus = codStatus
            };

            // This call sits outside the try, so an exception it throws is not turned into a 400
            // or 500 by the handlers below.
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                var db = new DataBaseEntities();
                IQueryable<DAV> querySelect;
                // Only OrdemServico selects service orders; every other TipoDAV value falls
                // through to the pre-sale query.
                if (tipoDAV == TipoDAV.OrdemServico)
                {
                    // An order is listed only for the requested company, with a status other than
                    // 2 and at least one product line, so an order with no products never appears.
                    querySelect = from os in db.TAB_OrdensServicosNew
                                      join cli in db.TAB_Clientes on os.CodClientes equals cli.Cod
                                      where os.CodEmpresas == objParam.codEmpresa && os.CodOrdensServicosNewStatus != 2 && db.TAB_OrdensServicosNewProdutos.Where(it => it.CodOrdensServicosNew == os.Cod).Count() > 0
                                      select new DAV
                                      {
                                          Codigo = os.Cod,
                                          _NumeroDAV = os.NumeroDAV,
                                          DataAbertura = os.DataAbertura,
                                          HoraEmissao = os.HoraInicial,
                                          CodigoVendedor = (int?)(from vend in db.TAB_Funcionarios where vend.Cod == os.CodFuncionarios && vend.Ativo == true select vend.Cod).FirstOrDefault(),
                                          CodigoCliente = cli.Cod,
                                          NomeCliente = cli.Descricao,
                                          ValorTotal = (db.TAB_OrdensServicosNewProdutos.Where(it =>  it.CodOrdensServicosNew == os.Cod).Sum(it => (decimal?)it.ValorTotal) ?? 0)
                                                                    - (os.ValorDesconto ?? 0) + (os.ValorFrete ?? 0),
                                          Desconto = os.ValorDesconto ?? 0,
                                          Acrescimo = os.ValorFrete ?? 0,
                                          Status = os.CodOrdensServicosNewStatus ?? 0,
                                          Observacao = os.Observacoes,
                                          DataImpressaoDAV = os.DataImpressaoDAV
                                      };
                }
                else
                {

                    // The same shape is built from pre-sales, keeping the requested company, a
                    // status other than 1 and at least one item.
                    querySelect = from pre in db.TAB_PreVenda
                                      join cli in db.TAB_Clientes on pre.CodClientes equals cli.Cod
                                      where pre.CodEmpresas == objParam.codEmpresa && pre.Status != 1 && db.TAB_PreVendaItens.Where(it => it.CodPreVenda == pre.Cod).Count() > 0
                                      select new DAV
                                      {
                                          Codigo = pre.Cod,
                                          _NumeroDAV = pre.NumeroDAV,
                                          DataAbertura = pre.Data,
                                          HoraEmissao = "",
                                          CodigoVendedor = (int?)(from vend in db.TAB_Funcionarios where vend.Cod == pre.CodFuncionarios && vend.Ativo == true select vend.Cod).FirstOrDefault(),
                                          CodigoCliente = cli.Cod,
                                          NomeCliente = cli.Descricao,
                                          ValorTotal = db.TAB_PreVendaItens.Where(it => it.CodPreVenda == pre.Cod).Sum(it => (it.Total ?? 0) + (it.ValorICMSST ?? 0) + (it.ValorIPI ?? 0)) - (pre.ValorDesconto ?? 0) + (pre.ValorFrete ?? 0),
                                          Desconto = pre.ValorDesconto ?? 0,
                                          Acrescimo = pre.ValorFrete ?? 0,
                                          Status = (int)(pre.Status ?? 0),
                                          Observacao = pre.Observacoes,
                                          DataImpressaoDAV = pre.DataImpressaoDAV
                                      };
                }

                // The predicate starts as always true, so with no filters every row of the base
                // query is returned; each And below adds one more condition.
                var predicate = PredicateBuilder.True<DAV>();
                if (objParam.numeroDAV > 0)
                    predicate = predicate.And(x => x._NumeroDAV == objParam.numeroDAV);
                if (objParam.codCliente > 0)
                    predicate = predicate.And(x => x.CodigoCliente == objParam.codCliente);
                if (objParam.dataInicial.HasValue)
                    predicate = predicate.And(x => x.DataAbertura >= objParam.dataInicial);
                if (objParam.dataFinal.HasValue)
                    predicate = predicate.And(x => x.DataAbertura <= objParam.dataFinal);
                if (objParam.codStatus.HasValue)
                    predicate = predicate.And(x => x.Status == objParam.codStatus);
                // For GerarCupomFiscal no print-date condition is added, so documents printed on
                // any day are returned too.
                if (finalidadeConsulta == FinalidadeConsulta.ImpressaoDAV)
                {
                    DateTime hoje = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);
                    DateTime amanha = hoje.AddDays(1);
                    // The window is the whole of today, so a document printed on an earlier
                    // day is excluded and one printed today stays listed; this matches a stored
                    // DataImpressaoDAV at any time of today, as the POST stores
                    // DateTime.Now with its time.
                    predicate = predicate.And(x => x.DataImpressaoDAV == null || (x.DataImpressaoDAV >= hoje && x.DataImpressaoDAV < amanha));
                }

                // AsExpandable lets LinqKit expand the combined predicate before Entity Framework
                // translates it. ToList runs the query inside the try, so a database error becomes
                // a 500.
                return Ok(querySelect.AsExpandable().Where(predicate).ToList());
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule messages go back to the caller as a 400 body.
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }
        #endregion

        #region POST

        /// <summary>
        /// Answers POST api/Calterio/DAVs/Impressao and confirms that one document was printed on a
        /// given ECF.
        /// </summary>
        [HttpPost]
        [Route("Calterio/DAVs/Impressao")]
        public IHttpActionResult PostDAVsImpressaoCalterio_V1([FromUri]int codEmpresa, [FromUri]int codigoDAV, [FromUri]TipoDAV tipoDAV, [FromUri]int codECF,
                                                               [FromUri]int contadorOrdemOperacaoECFImpressao)
        {
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                // A zero ECF code is rejected before any database access.
                if (codECF == 0)
                    throw new RegraDeNegocioException("É obrigatório informar o código do ECF.");

                var db = new DataBaseEntities();
                if (tipoDAV == TipoDAV.OrdemServico)
                {
                    // The lookup needs both company and code to match, so a code that belongs to
                    // another company is reported as not found.
                    var os = db.TAB_OrdensServicosNew.Where(o => o.CodEmpresas == codEmpresa && o.Cod == codigoDAV).FirstOrDefault();
                    if (os != null)
                    {
                        // A second confirmation is refused, which keeps the first timestamp, ECF
                        // and counter unchanged.
                        if (os.DataImpressaoDAV.HasValue)
                            throw new RegraDeNegocioException("O DAV-OS já teve sua impressão confirmada.");

                        // The server's local time is stored with its time part; the GET print
                        // filter compares this value against today's window.
                        os.DataImpressaoDAV = DateTime.Now;
                        os.CodECF = codECF;
                        os.ContadorOrdemOperacaoECFImpressao = contadorOrdemOperacaoECFImpressao;
                        // The three stamped columns are flagged as modified so that SaveChanges
                        // writes them for this entity.
                        db.Entry(os).Property(x => x.DataImpressaoDAV).IsModified = true;
                        db.Entry(os).Property(x => x.CodECF).IsModified = true;
                        db.Entry(os).Property(x => x.ContadorOrdemOperacaoECFImpressao).IsModified = true;
                        db.SaveChanges();
                    }
                    else
                    {
                        throw new RegraDeNegocioException("O DAV-OS não foi encontrado.");
                    }
                }
                else
                {
                    // Pre-sales follow the same steps as service orders, with messages that name
                    // DAV-OR.
                    var pre = db.TAB_PreVenda.Where(p => p.CodEmpresas == codEmpresa && p.Cod == codigoDAV).FirstOrDefault();
                    if (pre != null)
                    {
                        if (pre.DataImpressaoDAV.HasValue)
                            throw new RegraDeNegocioException("O DAV-OR já teve sua impressão confirmada.");

                        pre.DataImpressaoDAV = DateTime.Now;
                        pre.CodECF = codECF;
                        pre.ContadorOrdemOperacaoECFImpressao = contadorOrdemOperacaoECFImpressao;
                        db.Entry(pre).Property(x => x.DataImpressaoDAV).IsModified = true;
                        db.Entry(pre).Property(x => x.CodECF).IsModified = true;
                        db.Entry(pre).Property(x => x.ContadorOrdemOperacaoECFImpressao).IsModified = true;
                        db.SaveChanges();
                    }
                    else
                    {
                        throw new RegraDeNegocioException("O DAV-OR não foi encontrado.");
                    }
                }

                // On success the body is a fixed confirmation string.
                return Ok("Impressão confirmada!");
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }
        #endregion

        #region Objetos internos

        /// <summary>
        /// DAV is the shape returned by the list action; Numero, NumeroDAV and DataEmissao are
        /// computed from the stored fields instead of being set.
        /// </summary>
        internal class DAV
        {
            public int Codigo { get; set; }
            /// <summary>
            /// Numero repeats Codigo; it does not hold the DAV number.
            /// </summary>
            public int Numero => Codigo;
            /// <summary>
            /// The stored number is padded to ten digits: 123 gives "0000000123". A null number
            /// gives an empty ToString, which pads to ten zeros.
            /// </summary>
            public string NumeroDAV => _NumeroDAV.ToString().PadLeft(10, '0');
            public string DataEmissao => FormatHelper.Data(DataAbertura);
            public string HoraEmissao { get; set; }
            public int? CodigoVendedor { get; set; }
            public int CodigoCliente { get; set; }
            public string NomeCliente { get; set; }
            public decimal ValorTotal { get; set; }
            public decimal Desconto { get; set; }
            public decimal Acrescimo { get; set; }
            public int Status { get; set; }
            public string Observacao { get; set; }

            /// <summary>
            /// These three properties feed filtering and the computed fields but are left out of
            /// the JSON output.
            /// </summary>
            [JsonIgnore]
            public DateTime? DataImpressaoDAV { get; set; }
            [JsonIgnore]
            public int? _NumeroDAV { get; set; }
            [JsonIgnore]
            public DateTime? DataAbertura { get; set; }
        }

        /// <summary>
        /// Only ImpressaoDAV changes the GET query; GerarCupomFiscal leaves it unchanged.
        /// </summary>
        public enum FinalidadeConsulta
        {
            ImpressaoDAV = 1,
            GerarCupomFiscal = 2
        }

        #endregion
    }
}
