/*
 * Sends pending order shipments to the Fusion integration when an automatic routine is triggered
 * over HTTP. Post validates the request, opens a DataBaseEntities context into _db and calls
 * RealizarEnvioPedidosExpedicoes. That method loads the routine's settings by code and gets the
 * shipments from RetornaPedidosExpedicoes, which runs raw SQL and maps the rows into
 * PedidoExpedicao objects. It then sends them to Fusion in batches of 100, flags the expedition
 * items that came back integrated, and writes each outcome through GravarLog. Every helper reads
 * _db, so Post must assign it before calling any of them.
 */
using Evvavex.RegrasPromocoes;
using Evvavex.RegrasPromocoes.Entidades;
using Evvavex.Util;
using Hangfire;
using Newtonsoft.Json;
using Jalritor.Boleto;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Fusion;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Impostos;
using Jalritor.Integracoes;
using Jalritor.Integracoes.Fusion;
using Jalritor.Integracoes.Fusion.Entidades;
using Jalritor.TEF;
using Jalritor.TEF.Entidades;
using Jalritor.Util.Report;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using System.Web.Http;
using RD = Jalritor.ERP.Dominio;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas
{
    [RoutePrefix("api")]
    public class RotinasAutomaticasFusionController : ApiController
    {
        /// <summary>
        /// Database context for the current request, created in Post and used by every other method
        /// here, including GravarLog; it is null until Post has passed validation.
        /// </summary>
        private DataBaseEntities _db;

        [HttpPost]
        [Route("RotinasAutomaticas/Fusion")]
        public IHttpActionResult Post([FromBody] int codRotinasAutomaticasFusion)
        {
            try
            {
                // Validation runs before the context is created, so a rejected request never opens
                // a database connection and has no context to log with.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.RotinasAutomaticas);
                _db = new DataBaseEntities(true);

                RealizarEnvioPedidosExpedicoes(codRotinasAutomaticasFusion);

                return Ok();
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors and any other exception get the same 500 response carrying
                // the exception; failures during the send itself are caught lower down and logged,
                // so they do not reach here.
                return InternalServerError(ex);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }

        private void RealizarEnvioPedidosExpedicoes(int codRotinasAutomaticasFusion)
        {
            // If no routine exists for the given code the result is null and the method returns
            // quietly, with nothing sent and no log written.
            var pesquisarRotinasAutomaticasFusion = new PesquisarRotinasAutomaticasFusion(_db).Pesquisar(codRotinasAutomaticasFusion);

            if (pesquisarRotinasAutomaticasFusion != null)
            {
                var pedidosExpedicoes = RetornaPedidosExpedicoes(pesquisarRotinasAutomaticasFusion);

                if (pedidosExpedicoes.Any())
                {
                    try
                    {
                        // Login, password and environment come from the routine record; the
                        // environment enum value is turned into its id and then into an int before
                        // it goes into the Fusion configuration.
                        var fusion = new Jalritor.Integracoes.Fusion.Fusion(new Configuracao()
                        {
                            Login = pesquisarRotinasAutomaticasFusion.Login,
                            Senha = pesquisarRotinasAutomaticasFusion.Senha,
                            TipoAmbiente = ConversorHelper.Int(EnumHelper.RetornaIdDoEnumerado<RotinasAutomaticasFusionTipoAmbiente>(pesquisarRotinasAutomaticasFusion.TipoAmbiente))
                        });

                        // Sends in slices of 100. With 250 shipments, i takes the values 0, 100
                        // and 200, giving batches of 100, 100 and 50.
                        for (int i = 0; i < pedidosExpedicoes.Count; i += 100)
                        {
                            fusion.AdicionarPedidosExpedicoes(pedidosExpedicoes.Skip(i).Take(100).ToList());
                        }
                    }
                    catch (RegraDeNegocioException ex)
                    {
                        // An exception in any batch leaves the loop, so the batches after the
                        // failing one are not sent in this run; only the message is logged and
                        // execution goes on to the update step below.
                        GravarLog($"Envio não realizado. Motivo: {ex.Message}");
                    }
                    catch (Exception ex)
                    {
                        GravarLog($"Envio não realizado. Motivo: {ex.Message}");
                    }

                    var gravarExpedicaoItens = new RegrasDeNegocio.Expedicao.ExpedicaoItens.GravarExpedicaoItens(_db);
                    // Only entries whose IntegradaFusion flag is true at this point are updated.
                    // Each update passes the order code, the expedition code (held in
                    // Entrega.Carga) and false.
                    pedidosExpedicoes.Where(x => x.IntegradaFusion).ToList().ForEach(x => gravarExpedicaoItens.AtualizaExpedicaoItensIntegracaoFusion(x.Entrega.CodPedidos, x.Entrega.Carga, false));

                    GravarLog("Integração realizada com êxito");
                }
                else
                {
                    // Logs an empty run so that the routine's history still shows it executed.
                    GravarLog("Rotina automática executada, porém nenhum pedido/expedição encontrado para integrar com a Fusion.");
                }
            }
        }

        /// <summary>
        /// Builds one T-SQL statement. A CTE collects order and expedition data with per-order
        /// totals, and an outer select adds customer, route, city and delivery-address columns. The
        /// rows are then reduced to one PedidoExpedicao per order and expedition pair.
        /// </summary>
        private List<PedidoExpedicao> RetornaPedidosExpedicoes(TAB_RotinasAutomaticasFusion tabRotinasAutomaticasFusion)
        {
            var sqlQuery = new System.Text.StringBuilder();
            sqlQuery.AppendLine(" with cte_PedidosExpedicoes as ( ");
            sqlQuery.AppendLine(" SELECT ");
            sqlQuery.AppendLine(" 	ped.Cod as CodPedidos, ");
            sqlQuery.AppendLine(" 	isnull(nt.NumeroNota, 0) as NumeroNota, ");
            sqlQuery.AppendLine(" 	isnull(ped.Numero, 0) as NumeroPedido, ");
            // Joins the two observation fields with " - " only when the additional text is not
            // empty. For example "Fragil" and "Portao 2" give "Fragil - Portao 2", while "Fragil"
            // and an empty field give just "Fragil".
            sqlQuery.AppendLine(" 	isnull(ped.Observacoes, '') + CASE isnull(ped.ObservacoesAdicionais, '') WHEN '' THEN '' ELSE ' - ' + ped.ObservacoesAdicionais END ObservacoesEntrega, ");
            sqlQuery.AppendLine(" 	isnull(nt.Serie, '') as SerieNota, ");
            sqlQuery.AppendLine(" 	exp.Cod as CodExpedicao, ");
            sqlQuery.AppendLine(" 	exp.DataSaida as DataSaidaExpedicao, ");
            sqlQuery.AppendLine(" 	nt.DataEmissao as DataEmissaoNF, ");
            sqlQuery.AppendLine(" 	exp.Data as DataExpedicao, ");
            sqlQuery.AppendLine(" 	isnull(ped.CodClientes, 0) as CodClientes, ");
            sqlQuery.AppendLine(" 	isnull(ped.CodFuncionarios, 0) as CodFuncionarios, ");
            sqlQuery.AppendLine(" 	ped.Data as DataPedido, ");
            sqlQuery.AppendLine(" 	isnull(ped.CodEmpresas, 0) as CodEmpresasPedido, ");
            sqlQuery.AppendLine(" 	isnull(exp.CodEmpresas, 0) as CodEmpresasExpedicao, ");
            // Cubage is the sum of item quantity times product cubage over the whole order. It is
            // computed per order, so it repeats on every row of that order.
            sqlQuery.AppendLine(" 	isnull((SELECT Sum(isnull(it.Quantidade, 0) * isnull(pr.Cubagem, 0)) ");
            sqlQuery.AppendLine(" 			FROM TAB_PedidosItens it ");
            sqlQuery.AppendLine(" 			INNER JOIN TAB_Produtos pr on it.CodProdutos = pr.Cod ");
            sqlQuery.AppendLine(" 			WHERE it.CodPedidos = ped.Cod ");
            sqlQuery.AppendLine(" 			), 0.0) as Cubagem, ");
            // Weight comes from one of two sources depending on the general configuration. With
            // lot-based weight it sums PesoBruto from VIEW_PedidosItensPesos, and it also
            // restricts that join to the order's company when lot details are controlled per
            // company. Otherwise it sums quantity times the product's gross weight.
            if (ConversorHelper.Bool(_db.ConfGeral.CalcularPesoPorLote))
            {
                sqlQuery.AppendLine(@" 	isnull((SELECT Sum(itPeso.PesoBruto)
            FROM TAB_PedidosItens it 
            INNER JOIN VIEW_PedidosItensPesos itPeso on itPeso.CodPedidosItens = it.Cod
            " + (ConversorHelper.Bool(_db.ConfGeral.ControlarProdutosLotesDetalhesEmpresas) ? " And itPeso.CodEmpresas = ped.CodEmpresas " : "") + @"
            WHERE it.CodPedidos = ped.Cod
           ), 0.0) as PesoTotalProdutos, ");
            }
            else
            {
                sqlQuery.AppendLine(" 	isnull((SELECT Sum(isnull(it.Quantidade, 0) * isnull(pr.PesoBruto, 0)) ");
                sqlQuery.AppendLine(" 			FROM TAB_PedidosItens it ");
                sqlQuery.AppendLine(" 			INNER JOIN TAB_Produtos pr on it.CodProdutos = pr.Cod ");
                sqlQuery.AppendLine(" 			WHERE it.CodPedidos = ped.Cod ");
                sqlQuery.AppendLine(" 		   ), 0.0) as PesoTotalProdutos, ");
            }
            sqlQuery.AppendLine(" 	isnull(ped.CodClientesEnderecos, 0) as CodClientesEnderecos, ");
            // Order total is the sum of item totals plus ICMS ST, FCP ST and IPI, minus the
            // percentage discount on the plain item totals, minus fixed discounts, plus surcharges
            // and freight. Example: items 1000 with ST 50 give 1050; 10% of 1000 removes 100
            // (950); a discount of 20 gives 930; a surcharge of 5 and freight of 30 give 965.
            sqlQuery.AppendLine(" 	isnull((SELECT SUM(isnull(it.ValorTotal, 0) + isnull(it.ValorICMSST, 0) + isnull(it.ValorICMSFCPST, 0) + isnull(it.ValorIPI, 0)) ");
            sqlQuery.AppendLine(" 			FROM TAB_PedidosItens it  ");
            sqlQuery.AppendLine(" 			WHERE it.CodPedidos = ped.Cod ");
            sqlQuery.AppendLine(" 		   ), 0) ");
            sqlQuery.AppendLine(" 		   - (isnull((SELECT SUM(it.ValorTotal) ");
            sqlQuery.AppendLine(" 					  FROM TAB_PedidosItens it ");
            sqlQuery.AppendLine(" 					  WHERE it.CodPedidos = ped.Cod), 0) ");
            sqlQuery.AppendLine(" 		   * isnull(ped.DescontoPercentual, 0) / 100)  ");
            sqlQuery.AppendLine(" 		   - isnull(ped.Descontos, 0) ");
            sqlQuery.AppendLine(" 		   + isnull(ped.Acrescimos, 0) ");
            sqlQuery.AppendLine(" 		   + isnull(ped.ValorFrete, 0) ");
            sqlQuery.AppendLine(" 	As ValorTotal ");
            // Joining order items and products yields one row per order item, and pedIt.Cod is in
            // the GROUP BY, so an order with several items returns several identical-looking rows
            // that are collapsed in C# below.
            sqlQuery.AppendLine(" FROM TAB_Expedicao exp ");
            sqlQuery.AppendLine(" INNER JOIN TAB_ExpedicaoItens expIt on expIt.CodExpedicao = exp.Cod ");
            sqlQuery.AppendLine(" INNER JOIN TAB_Pedidos ped on ped.Cod = expIt.CodPedidos ");
            sqlQuery.AppendLine(" INNER JOIN TAB_PedidosItens pedIt on pedIt.CodPedidos = ped.Cod ");
            sqlQuery.AppendLine(" INNER JOIN TAB_Produtos prod on prod.Cod = pedIt.CodProdutos ");
            // The left join keeps expedition items without a note; their number and series become
            // 0 and empty, and the emission date stays null.
            sqlQuery.AppendLine(" LEFT JOIN TAB_Notas nt on nt.Cod = expIt.CodNotas ");
            // Only expeditions in the configured status and company are read, and only items not
            // yet flagged as integrated with Fusion.
            sqlQuery.AppendLine(" WHERE exp.CodExpedicaoStatus = @codExpedicaoStatus ");
            sqlQuery.AppendLine(" AND exp.CodEmpresas = @codEmpresas ");
            sqlQuery.AppendLine(" AND isnull(expIt.IntegradaFusion, 0) = 0 ");
            // Drops an entire expedition if any of its items has no note (CodNotas null or 0), so
            // partly invoiced loads are never sent.
            sqlQuery.AppendLine(" AND NOT EXISTS (SELECT 1 FROM TAB_ExpedicaoItens itn WHERE isnull(itn.CodNotas, 0) = 0 AND itn.CodExpedicao = exp.Cod) ");
            sqlQuery.AppendLine(" GROUP BY ");
            sqlQuery.AppendLine(" ped.Cod, ");
            sqlQuery.AppendLine(" nt.NumeroNota, ");
            sqlQuery.AppendLine(" nt.Serie, ");
            sqlQuery.AppendLine(" pedIt.Cod, ");
            sqlQuery.AppendLine(" exp.Cod, ");
            sqlQuery.AppendLine(" ped.ValorFrete, ");
            sqlQuery.AppendLine(" ped.Acrescimos, ");
            sqlQuery.AppendLine(" ped.Descontos, ");
            sqlQuery.AppendLine(" ped.DescontoPercentual, ");
            sqlQuery.AppendLine(" ped.Numero, ");
            sqlQuery.AppendLine(" ped.Observacoes, ");
            sqlQuery.AppendLine(" ped.ObservacoesAdicionais, ");
            sqlQuery.AppendLine(" ped.CodEmpresas, ");
            sqlQuery.AppendLine(" exp.CodEmpresas, ");
            sqlQuery.AppendLine(" ped.CodFuncionarios, ");
            sqlQuery.AppendLine(" ped.Data, ");
            sqlQuery.AppendLine(" exp.DataSaida, ");
            sqlQuery.AppendLine(" nt.DataEmissao, ");
            sqlQuery.AppendLine(" exp.Data, ");
            sqlQuery.AppendLine(" ped.CodClientes, ");
            sqlQuery.AppendLine(" ped.CodClientesEnderecos ");
            sqlQuery.AppendLine(" ) ");
            // The outer query adds customer data. The inner join on TAB_Clientes drops orders
            // whose customer code (0 when null) matches no customer.
            sqlQuery.AppendLine(" SELECT  ");
            sqlQuery.AppendLine(" 	pedEx.CodPedidos, ");
            sqlQuery.AppendLine(" 	pedEx.NumeroNota, ");
            sqlQuery.AppendLine(" 	pedEx.NumeroPedido, ");
            sqlQuery.AppendLine(" 	pedEx.ObservacoesEntrega, ");
            sqlQuery.AppendLine(" 	pedEx.SerieNota, ");
            sqlQuery.AppendLine(" 	pedEx.CodExpedicao, ");
            sqlQuery.AppendLine(" 	pedEx.DataSaidaExpedicao, ");
            sqlQuery.AppendLine(" 	pedEx.DataEmissaoNF, ");
            sqlQuery.AppendLine(" 	pedEx.DataExpedicao, ");
            sqlQuery.AppendLine(" 	pedEx.CodClientes, ");
            sqlQuery.AppendLine(" 	pedEx.CodFuncionarios, ");
            sqlQuery.AppendLine(" 	pedEx.DataPedido, ");
            sqlQuery.AppendLine(" 	pedEx.CodEmpresasPedido, ");
            sqlQuery.AppendLine(" 	pedEx.CodEmpresasExpedicao, ");
            sqlQuery.AppendLine(" 	pedEx.Cubagem, ");
            sqlQuery.AppendLine(" 	pedEx.PesoTotalProdutos, ");
            sqlQuery.AppendLine(" 	pedEx.CodClientesEnderecos, ");
            sqlQuery.AppendLine(" 	pedEx.ValorTotal, ");
            sqlQuery.AppendLine("    isnull((SELECT TOP 3 clie.Email + ', ' ");
            sqlQuery.AppendLine(" 		    FROM TAB_ClientesEmail clie ");
            sqlQuery.AppendLine(" 		    WHERE clie.CodClientes = cli.Cod ");
            sqlQuery.AppendLine(" 		    FOR XML PATH('')), '') as Email, ");
            sqlQuery.AppendLine("    isnull((SELECT TOP 3 tel.Descricao + ', ' ");
            sqlQuery.AppendLine(" 		    FROM TAB_Telefones tel ");
            sqlQuery.AppendLine(" 		    WHERE tel.CodCadastro = cli.Cod ");
            sqlQuery.AppendLine(" 		    AND tel.Tabela = 'TAB_Clientes' ");
            sqlQuery.AppendLine(" 		    FOR XML PATH('')), '') as Telefone, ");
            // TipoPessoa 0, or null, selects the CPF; any other value selects the CNPJ.
            sqlQuery.AppendLine("    CASE WHEN isnull(cli.TipoPessoa, 0) = 0 THEN isnull(cli.CPF, '') ELSE isnull(cli.CNPJ, '') End CPFCNPJCliente, ");
            sqlQuery.AppendLine("    isnull(cli.CodRotas, 0) as CodRotas, ");
            sqlQuery.AppendLine("    isnull(rt.Descricao, '') as Rota, ");
            sqlQuery.AppendLine("    isnull(cli.NomeFantasia, '') as NomeFantasiaCliente, ");
            sqlQuery.AppendLine("    isnull(cli.Descricao, '') as Cliente, ");
            sqlQuery.AppendLine("    cli.DataCadastro as DataCadastroCliente, ");
            sqlQuery.AppendLine("    isnull(cli.Endereco, '') as EnderecoCliente, ");
            sqlQuery.AppendLine("    isnull(cli.Bairro, '') as BairroCliente, ");
            sqlQuery.AppendLine("    isnull(cli.EnderecoNumero, '') as EnderecoNumeroCliente, ");
            sqlQuery.AppendLine("    isnull(cli.CEP, '') as CEPCliente, ");
            sqlQuery.AppendLine("    isnull(cli.PontoReferencia, '') as PontoReferenciaCliente, ");
            sqlQuery.AppendLine("    isnull(cid.Estado, '') as UFCliente, ");
            sqlQuery.AppendLine("    isnull(cid.Descricao, '') as CidadeCliente, ");
            // These columns come from the order's chosen delivery address and are separate from
            // the customer's registered address above; they are empty when the order has no
            // matching delivery address.
            sqlQuery.AppendLine("    isnull(cidEnd.Estado, '') as UFEnd, ");
            sqlQuery.AppendLine("    isnull(cidEnd.Descricao, '') as CidadeEnd, ");
            sqlQuery.AppendLine("    isnull(cliEnd.Bairro, '') as BairroEnd, ");
            sqlQuery.AppendLine("    isnull(cliEnd.Endereco, '') as EnderecoEnd, ");
            sqlQuery.AppendLine("    isnull(cliEnd.EnderecoNumero, '') as EnderecoNumeroEnd, ");
            sqlQuery.AppendLine("    isnull(cliEnd.CEP, '') as CEPEnd, ");
            sqlQuery.AppendLine("    isnull(cliEnd.PontoReferencia, '') as PontoReferenciaEnd ");
            sqlQuery.AppendLine(" FROM cte_PedidosExpedicoes pedEx ");
            sqlQuery.AppendLine(" INNER JOIN TAB_Clientes cli on cli.Cod = pedEx.CodClientes ");
            sqlQuery.AppendLine(" LEFT JOIN TAB_Rotas rt on rt.Cod = cli.CodRotas ");
            sqlQuery.AppendLine(" LEFT JOIN TAB_Cidades cid on cid.Cod = cli.CodCidades ");
            sqlQuery.AppendLine(" LEFT JOIN TAB_ClientesEnderecos cliEnd on cliEnd.Cod = pedEx.CodClientesEnderecos ");
            sqlQuery.AppendLine(" LEFT JOIN TAB_Cidades cidEnd on cidEnd.Cod = cliEnd.CodCidades ");
            sqlQuery.AppendLine(" ORDER BY pedEx.CodPedidos ");

            // Status and company are bound as SQL parameters, not concatenated into the text.
            var select = _db.Database.SqlQuery<PedidoExpedicaoConsulta>(sqlQuery.ToString(),
                new SqlParameter("@codExpedicaoStatus", tabRotinasAutomaticasFusion.CodExpedicaoStatus),
                new SqlParameter("@codEmpresas", tabRotinasAutomaticasFusion.CodEmpresas)).AsQueryable();

            // Grouping by order and expedition and taking the first row removes the per-item
            // duplicates, and it runs in memory over the rows the query returned. E-mail and phone
            // strings are split on commas and blank pieces are dropped: "a, b, " yields "a" and "
            // b", keeping the leading space.
            var resutado = select.GroupBy(x => new {x.CodPedidos, x.CodExpedicao }).Select(x => x.First()).Select(pedEx => new PedidoExpedicao()
            {
                Entrega = new Entrega()
                {
                    CodPedidos = pedEx.CodPedidos,
                    NumeroNota = pedEx.NumeroNota,
                    NumeroPedido = pedEx.NumeroPedido,
                    SerieNota = pedEx.SerieNota,
                    Carga = pedEx.CodExpedicao,
                    Cubagem = pedEx.Cubagem,
                    ValorTotal = pedEx.ValorTotal,
                    PesoTotalProdutos = pedEx.PesoTotalProdutos,
                    CodEmpresasExpedicao = pedEx.CodEmpresasExpedicao,
                    CodEmpresasPedido = pedEx.CodEmpresasPedido,
                    CodRotas = pedEx.CodRotas,
                    Rota = pedEx.Rota,
                    CodFuncionarios = pedEx.CodFuncionarios,
                    DataPedido = pedEx.DataPedido,
                    Observacoes = pedEx.ObservacoesEntrega,
                    DataEmissaoNF = pedEx.DataEmissaoNF,
                    Cliente = new Cliente()
                    {
                        Cod = pedEx.CodClientes,
                        RazaoSocial = pedEx.Cliente,
                        NomeFantasia = pedEx.NomeFantasiaCliente,
                        CPFCNPJ = pedEx.CPFCNPJCliente,
                        Endereco = pedEx.EnderecoCliente,
                        Bairro = pedEx.BairroCliente,
                        EnderecoNumero = pedEx.EnderecoNumeroCliente,
                        UF = pedEx.UFCliente,
                        Cidade = pedEx.CidadeCliente,
                        CEP = pedEx.CEPCliente,
                        Email = pedEx.Email.Split(',').Where(x => !string.IsNullOrWhiteSpace(x)).ToList(),
                        Telefone = pedEx.Telefone.Split(',').Where(x => !string.IsNullOrWhiteSpace(x)).ToList(),
                        DataCadastro = pedEx.DataCadastroCliente,
                        CodEmpresas = pedEx.CodEmpresasPedido,
                        CodRotas = pedEx.CodRotas,
                        Rota = pedEx.Rota,
                        PontoReferencia = pedEx.PontoReferenciaCliente,
                    },
                    EntregaEnd = new EntregaEnd()
                    {
                        UF = pedEx.UFEnd,
                        Cidade = pedEx.CidadeEnd,
                        Bairro = pedEx.BairroEnd,
                        Endereco = pedEx.EnderecoEnd,
                        EnderecoNumero = pedEx.EnderecoNumeroEnd,
                        CEP = pedEx.CEPEnd,
                        PontoReferencia = pedEx.PontoReferenciaEnd,
                        CodClientesEnderecos = pedEx.CodClientesEnderecos,
                        CodClientes = pedEx.CodClientes,
                    },
                },
                Carga = new Carga()
                {
                    CodExpedicao = pedEx.CodExpedicao,
                    DataSaidaExpedicao = pedEx.DataSaidaExpedicao,
                    DataExpedicao = pedEx.DataExpedicao,
                    NumeroPedido = pedEx.NumeroPedido,
                    CodEmpresasExpedicao = pedEx.CodEmpresasExpedicao,
                }
            }).ToList();

            // Returns an empty list when nothing matches; the caller checks Any() before
            // contacting Fusion.
            return resutado;
        }

        /// <summary>
        /// Records a log entry for the Fusion routine with the current local time. Every call in
        /// this class uses the default persisteEntidade of true, which is passed straight to
        /// GravarRotinasAutomaticasLog.
        /// </summary>
        private void GravarLog(string descricao, bool persisteEntidade = true)
        {
            // The description goes through TextoHelper.Substring with start 0 and length 1000
            // before it is stored, so long exception messages are cut down to fit the log.
            new GravarRotinasAutomaticasLog(_db).Gravar(new RegrasDeNegocio.RotinasAutomaticas.Logs.Entidades.MV_RotinasAutomaticasLog()
            {
                Rotina = RotinaRotinasAutomaticas.IntegracaoFusion,
                Data = DateTime.Now,
                Descricao = TextoHelper.Substring(descricao, 0, 1000)
            }, persisteEntidade);
        }
    }
}
