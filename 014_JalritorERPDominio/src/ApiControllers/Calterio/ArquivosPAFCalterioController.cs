/*
 * Serves read-only endpoints under api/Calterio that build the U1, E2 and Z4 register rows from
 * the company, product, stock and invoice tables, plus an exclusion check. Every action first runs
 * ValidaRequisicaoApi against the request, then queries a new DataBaseEntities context. A
 * RegraDeNegocioException becomes a 400 response and any other exception a 500. E2 also counts the
 * change evidence for each row through VerificarAlteracao, summed across the product, stock and
 * company tables.
 */
using Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Linq.Expressions;
using System.Web.Http;
using System.Runtime.InteropServices.ComTypes;
using Jalritor.Util.UI.Mensagens;
using Telerik.Web.UI;
using System.Data.Entity;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PAF.Evidencias;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [RoutePrefix("api")]
    public class ArquivosPAFCalterioController : ApiController
    {
        /// <summary>
        /// Registro U1
        /// </summary>
        [HttpGet]
        [Route("Calterio/RegistroU1")]

        public IHttpActionResult GetRegistroU1Calterio_V1([FromUri]int codEmpresa)
        {
            //Validar a requisição
            new ValidaRequisicaoApi().Validar(Request);

            // The validation call sits before this try, so anything it throws is not turned into
            // 400 or 500 by the catches below.
            try
            {
                DataBaseEntities db = new DataBaseEntities();

                // Filters on Cod, so the response is a JSON array holding each matching company,
                // and an empty array when no company has that code.
                var listaRegistroU1 = db.TAB_Empresas
                    .Where(emp => emp.Cod == codEmpresa)
                    .Select((emp) => new
                    {
                        CNPJ = emp.CNPJ,
                        InscricaoEstadual = emp.InscricaoEstadual,
                        InscricaoMunicipal = emp.InscricaoMunicipal,
                        RazaoSocial = emp.RazaoSocial
                    });

                // ToList runs the query here, inside the try, so database errors reach the
                // catches.
                return Ok(listaRegistroU1.ToList());
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e);
            }
        }

        /// <summary>
        /// Registro E2
        /// </summary>
        [HttpGet]
        [Route("Calterio/RegistroE2")]

        public IHttpActionResult GetRegistroE2Calterio_V1([FromUri]int codEmpresa, [FromUri]List<int> listaProdutos, [FromUri]int tipoEstoque = 1)
        {
            //Validar a requisição
            new ValidaRequisicaoApi().Validar(Request);

            // Starts empty and is replaced by one of the two branches below.
            List<RegistroE2> retorno = new List<RegistroE2>();

            try
            {
                var db = new DataBaseEntities();

                // First throws when no company matches codEmpresa; that exception is not a
                // RegraDeNegocioException, so the caller gets a 500. The CNPJ read here is copied
                // into every E2 row.
                var parametrosEmpresa = db.TAB_Empresas.Where(emp => emp.Cod == codEmpresa).Select(emp => new { CNPJ = emp.CNPJ }).First();

                // The inner join keeps only products that have a stock row for this company and
                // stock type. A product with no such row is left out rather than reported with
                // zero stock.
                var listaRegistroE2 = db.TAB_Produtos
                    .Join(db.TAB_ProdutosEstoque, prod => prod.Cod, estoque => estoque.CodProdutos, (prod, estoque) => new { prod, estoque })
                    .Where(e => e.estoque.CodEmpresas == codEmpresa && e.estoque.TipoEstoque == tipoEstoque)
                    .Select((prod) => new RegistroE2()
                    {
                        ChaveTAB_Produtos = prod.prod.Cod,
                        ChaveTAB_ProdutosEstoque = prod.estoque.Cod,
                        CNPJ = parametrosEmpresa.CNPJ,
                        CodProduto = prod.prod.Cod,
                        CEST = prod.prod.CEST,
                        NCM = prod.prod.NCM ?? "",
                        Descricao = prod.prod.Descricao,
                        Unidade = prod.prod.UnidadeVenda,
                        Estoque = prod.estoque.EstoqueAtual ?? 0.0000M,
                        Mensuracao = "+",
                        QuantidadeRegistrosEvidencia = 0
                    });

                // An empty product list means no filter, so every product joined above is
                // returned.
                if (listaProdutos.Count > 0)
                {
                    // The Contains filter is applied to the query before ToList, so the product
                    // list is part of the database query. The second projection copies each field
                    // unchanged.
                    retorno = listaRegistroE2.Where(q => listaProdutos.Contains(q.CodProduto))
                                            .Select(q => new RegistroE2
                                            {
                                                ChaveTAB_Produtos = q.ChaveTAB_Produtos,
                                                ChaveTAB_ProdutosEstoque = q.ChaveTAB_ProdutosEstoque,
                                                CNPJ = q.CNPJ,
                                                CodProduto = q.CodProduto,
                                                CEST = q.CEST,
                                                NCM = q.NCM,
                                                Descricao = q.Descricao,
                                                Unidade = q.Unidade,
                                                Estoque = q.Estoque,
                                                Mensuracao = q.Mensuracao,
                                                QuantidadeRegistrosEvidencia = q.QuantidadeRegistrosEvidencia,
                                            }).ToList();
                }
                else
                {
                    retorno = listaRegistroE2.ToList();
                }

                // The list is already materialized, so the adjustments in this loop happen in
                // memory, row by row.
                foreach (RegistroE2 item in retorno)
                {
                    // Zero or negative stock flips the sign. For example, 5.0 keeps "+", while 0
                    // or -2.0 becomes "-".
                    if(item.Estoque <= 0)
                    {
                        item.Mensuracao = "-";
                    }

                    // Adds three evidence counts for register E2, one per table, each keyed by
                    // that table's code as a string. For example, 1 for the product, 0 for the
                    // stock row and 2 for the company give 3. The company term uses codEmpresa, so
                    // it is the same for every row.
                    item.QuantidadeRegistrosEvidencia = new VerificarAlteracao().VerificarAlteracaoDeDados("E2", "TAB_Produtos", item.ChaveTAB_Produtos.ToString()) +
                                               new VerificarAlteracao().VerificarAlteracaoDeDados("E2", "TAB_ProdutosEstoque", item.ChaveTAB_ProdutosEstoque.ToString()) +
                                               new VerificarAlteracao().VerificarAlteracaoDeDados("E2", "TAB_Empresas", codEmpresa.ToString());
                }


                return Ok(retorno);

            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e);
            }
        }

        /// <summary>
        /// Método que verifica se teve exclusão de dados do APP Calterio
        /// </summary>
        [HttpGet]
        [Route("Calterio/VerificarExclusao")]
        public IHttpActionResult GetVerificarExclusaoCalterio_V1()
        {
            //Validar a requisição
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                // The whole result comes from VerificarExclusaoDeDados with no parameters; this
                // action only wraps it with validation and error mapping.
                var retorno = new RegrasDeNegocio.PAF.Evidencias.VerificarExclusao().VerificarExclusaoDeDados();

                return Ok(retorno);

            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e);
            }
        }

        /// <summary>
        /// Registro Z4
        /// </summary>
        [HttpGet]
        [Route("Calterio/RegistroZ4")]

        public IHttpActionResult GetRegistroZ4Calterio_V1([FromUri]int codEmpresa, [FromUri]DateTime dataInicial, [FromUri]DateTime dataFinal, [FromUri]string cpfCnpj = "")
        {
            //Validar a requisição
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                DataBaseEntities db = new DataBaseEntities();

                // Keeps invoices of model "65" whose client document is neither null nor empty,
                // with DataEmissao between the two dates inclusive. If dataFinal carries a
                // midnight time, invoices issued later that day fall outside the range.
                var listaRegistroZ4 = db.TAB_Notas
                    .Where(nt => nt.CodEmpresas == codEmpresa && nt.DataEmissao >= dataInicial && nt.DataEmissao <= dataFinal && nt.Modelo.Equals("65") && (nt.CNPJCPFCliente ?? "") != "")
                    .GroupBy((nt) => new { nt.CNPJCPFCliente })
                    .Select((g) => new RegistroZ4()
                    {
                        CNPJ = g.Key.CNPJCPFCliente,
                        ValorTotalMensal = g.Sum(x => x.ValorContabil) ?? 0,
                        DataInicial = dataInicial,
                        DataFinal = dataFinal
                    });

                // The default empty string means no client filter. Otherwise the match is exact
                // against the stored document text, so a formatted and an unformatted document do
                // not match.
                if (cpfCnpj != "")
                {
                    listaRegistroZ4 = listaRegistroZ4.Where(x => x.CNPJ == cpfCnpj);
                }

                // No ToList here, so the query runs when the response is serialized, after this
                // method has returned.
                return Ok(listaRegistroZ4);
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e);
            }
        }


        /// <summary>
        /// Builds, without running it, a query of ICMS rules with UF "I" and a non-empty CSOSN. It
        /// takes rules of the given company together with rules whose company code is null or zero.
        /// </summary>
        private IQueryable<ProdutoICMS> RetornaQueryProdutoICMS(DataBaseEntities db, int codEmpresa)
        {

            var retorno = db.TAB_ProdutosICMS.Where((prodICMS) => prodICMS.UF == "I" && (prodICMS.CodEmpresas == codEmpresa || (prodICMS.CodEmpresas ?? 0) == 0) && prodICMS.CSOSN != "")
                                             .OrderByDescending(prodICMS => prodICMS.CodEmpresas)
                                             .Select((prodICMS) => new ProdutoICMS()
                                             {
                                                 Cod = prodICMS.Cod,
                                                 CodProdutos = prodICMS.CodProdutos,
                                                 AliquotaICMS = prodICMS.Aliquota,
                                                 BaseICMS = prodICMS.Base,
                                                 CFOP = prodICMS.CFOP,
                                                 CSOSN = prodICMS.CSOSN,
                                                 CST = prodICMS.CST,
                                                 AliquotaICMDiferido = prodICMS.AliquotaICMDiferido
                                             });

            // Returns the query unexecuted; it runs on the caller's context when the caller
            // enumerates it.
            return retorno;
        }
    }
}
