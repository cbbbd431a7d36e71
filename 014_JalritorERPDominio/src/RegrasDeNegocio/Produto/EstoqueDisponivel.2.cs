/*
 * Builds a grouped query of stock balances per product, company and LoteGrade from a signed
 * Formula string. Query first applies configuration: the purchase-order exclusion flag, the
 * configured company list and, on mobile, trimming of the formula. It then splits Formula on "|"
 * and reads each token as a sign plus a source code, storing the sign in an instance field. For
 * each source that got a sign, it passes that source's query to AdicionaQuery, which folds it into
 * one query variable. The combined rows are grouped, each quantity column is summed, and Saldo
 * adds the columns signed "+" and subtracts the rest.
 */
using Jalritor.ERP.Dominio.Context;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Estoques;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Estoques.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.NotasFiscais.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PedidosCompras;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PedidosCompras.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PedidosVendas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PedidosVendas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PlanoProducao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PlanoProducao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVendas;
using Jalritor.ERP.Dominio.Entidades;
using Jalritor.ERP.Dominio.CodeFirstStore;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto
{
    public partial class EstoqueDisponivel
    {
        /// <summary>
        /// The final GroupBy and Select only compose the returned IQueryable, so the grouping runs
        /// when the caller enumerates it. The codEmpresas passed in is used only when the
        /// configured company list does not replace it below.
        /// </summary>
        public IQueryable<Entidades.EstoqueDisponivel> Query(List<int> codEmpresas)
        {
            // Read on every call. It is used only inside the Saldo expression, where true turns
            // the PedidosCompra term into 0 even when a PC token gave it a sign. The PedidosCompra
            // column itself is still summed and returned.
            NaoConsiderarPedidosComprasDisponivel = db.ConfGeral.NaoConsiderarPedidosComprasDisponivel.Bool();
            if (Mobile)
            {
                // Replace is exact and case-sensitive, so only "-VF" and "+CF" are removed, and a
                // "+VF" or "-cf" token survives. Example: "+L1|-PV|-VF|+CF" becomes "+L1|-PV||",
                // and the loop below skips the empty pieces. The result is written back to
                // Formula, so it persists for later calls on the same instance.
                Formula = Formula.Replace("-VF", "").Replace("+CF", "");
            }
            else
            {
                // The configured company list is used only off mobile, when it is non-empty and
                // DesconsiderarEmpresasConfiguradorGeral is false. Otherwise the caller's
                // codEmpresas stays in force.
                if (!string.IsNullOrEmpty(db.ConfGeral.EmpresasEstoqueDisponivel) && !DesconsiderarEmpresasConfiguradorGeral)
                {
                    // Assigns a new list to the parameter and leaves the caller's list untouched.
                    // int.Parse accepts surrounding spaces, so "1, 3" gives [1, 3]. An empty
                    // entry, as in "1,,3" or a trailing comma, throws FormatException.
                    codEmpresas = Array.ConvertAll(db.ConfGeral.EmpresasEstoqueDisponivel.Split(','), int.Parse).ToList();
                }
            }

            // Stays null until AdicionaQuery receives the first per-source query. Formula must
            // therefore select at least one recognized source before the GroupBy at the end reads
            // it.
            IQueryable<Entidades.EstoqueDisponivel> query = null;
            // Collects the LN stock-type numbers so they are all fetched by one QueryEstoque call.
            // A repeated token such as "+L2|-L2" adds 2 twice, and the sign of the last occurrence
            // wins.
            List<int> codTiposEstoques = new List<int>();
            string operador;
            // Each token is a one-character sign followed by a source code. For example,
            // "+L1|-PV|+PC" yields ("+", "L1"), ("-", "PV") and ("+", "PC").
            string[] colunas = Formula.Split('|');
            foreach (string coluna in colunas)
            {
                // Empty pieces come from doubled, leading or trailing "|" and from the mobile
                // trimming above.
                if (string.IsNullOrEmpty(coluna))
                    continue;

                // The sign is not validated. Saldo treats "+" as add and any other character as
                // subtract. A one-character token leaves an empty code, which matches no case.
                operador = coluna.Substring(0, 1);
                // Codes are compared upper-cased, so "+l1" acts like "+L1". An unknown code
                // matches no case and is ignored without error.
                switch (coluna.Substring(1).ToUpper())
                {
                    // Each LN case pairs stock type N with its own OperadorTipoEstoqueN field.
                    // This method only sets these sign fields and never clears them, so they keep
                    // their values across calls on the same instance.
                    case "L1":
                        codTiposEstoques.Add(1);
                        OperadorTipoEstoque1 = operador;
                        break;
                    case "L2":
                        codTiposEstoques.Add(2);
                        OperadorTipoEstoque2 = operador;
                        break;
                    case "L3":
                        codTiposEstoques.Add(3);
                        OperadorTipoEstoque3 = operador;
                        break;
                    case "L4":
                        codTiposEstoques.Add(4);
                        OperadorTipoEstoque4 = operador;
                        break;
                    case "L5":
                        codTiposEstoques.Add(5);
                        OperadorTipoEstoque5 = operador;
                        break;
                    case "L6":
                        codTiposEstoques.Add(6);
                        OperadorTipoEstoque6 = operador;
                        break;
                    case "L7":
                        codTiposEstoques.Add(7);
                        OperadorTipoEstoque7 = operador;
                        break;
                    case "L8":
                        codTiposEstoques.Add(8);
                        OperadorTipoEstoque8 = operador;
                        break;
                    case "L9":
                        codTiposEstoques.Add(9);
                        OperadorTipoEstoque9 = operador;
                        break;
                    case "L10":
                        codTiposEstoques.Add(10);
                        OperadorTipoEstoque10 = operador;
                        break;
                    case "L11":
                        codTiposEstoques.Add(11);
                        OperadorTipoEstoque11 = operador;
                        break;
                    case "L12":
                        codTiposEstoques.Add(12);
                        OperadorTipoEstoque12 = operador;
                        break;
                    case "L13":
                        codTiposEstoques.Add(13);
                        OperadorTipoEstoque13 = operador;
                        break;
                    case "L14":
                        codTiposEstoques.Add(14);
                        OperadorTipoEstoque14 = operador;
                        break;
                    case "L15":
                        codTiposEstoques.Add(15);
                        OperadorTipoEstoque15 = operador;
                        break;
                    // The non-stock sources only record a sign here. Their rows come from the
                    // matching Query method selected after the loop.
                    case "OS":
                        OperadorOrdensServicos = operador;
                        break;
                    case "PRV":
                        OperadorPreVenda = operador;
                        break;
                    case "PV":
                        OperadorPedidosVenda = operador;
                        break;
                    case "PC":
                        OperadorPedidosCompra = operador;
                        break;
                    case "VF":
                        OperadorVendaEntregaFutura = operador;
                        break;
                    case "CF":
                        OperadorCompraEntregaFutura = operador;
                        break;
                    case "PRD":
                        OperadorProducao = operador;
                        break;
                    case "PRDS":
                        OperadorProducoes = operador;
                        // PRDS enables two sources: the productions themselves, with the token's
                        // sign, and their components. The components always get "-", whatever sign
                        // PRDS carries.
                        OperadorProducoesComponentes = "-";
                        break;
                    case "PRDSET":
                        OperadorProducoesSementesEtapas = operador;
                        break;
                }
            }

            // Sources are added in this fixed order, regardless of their order in Formula. A
            // source is queried only when its sign field is non-empty.
            if (codTiposEstoques.Count > 0) AdicionaQuery(ref query, QueryEstoque(codEmpresas, codTiposEstoques));
            if (!string.IsNullOrEmpty(OperadorOrdensServicos)) AdicionaQuery(ref query, QueryOrdensServicos(codEmpresas));
            if (!string.IsNullOrEmpty(OperadorPreVenda)) AdicionaQuery(ref query, QueryPreVendas(codEmpresas));
            if (!string.IsNullOrEmpty(OperadorPedidosVenda)) AdicionaQuery(ref query, QueryPedidosVenda(codEmpresas));
            if (!string.IsNullOrEmpty(OperadorPedidosCompra)) AdicionaQuery(ref query, QueryPedidosCompra(codEmpresas));
            if (!string.IsNullOrEmpty(OperadorVendaEntregaFutura)) AdicionaQuery(ref query, QueryVendaFutura(codEmpresas));
            if (!string.IsNullOrEmpty(OperadorCompraEntregaFutura)) AdicionaQuery(ref query, QueryCompraFutura(codEmpresas));
            if (!string.IsNullOrEmpty(OperadorProducao)) AdicionaQuery(ref query, QueryProducao(codEmpresas));
            if (!string.IsNullOrEmpty(OperadorProducoes)) AdicionaQuery(ref query, QueryProducoes(codEmpresas));
            // No token sets this sign directly, so this source is queried only once PRDS has been
            // parsed.
            if (!string.IsNullOrEmpty(OperadorProducoesComponentes)) AdicionaQuery(ref query, QueryProducoesComponentes(codEmpresas));
            if (!string.IsNullOrEmpty(OperadorProducoesSementesEtapas)) AdicionaQuery(ref query, QueryProducoesSementesEtapas(codEmpresas));


            // Besides product, company and LoteGrade, the grouping key holds every sign field.
            // Rows merge only when their signs match, and the Saldo expression can read one sign
            // per column from g.Key. The Cod* columns are set to 0 because grouped rows carry no
            // single document code. Example: suppose L1 is "+", PV is "-" and PC is "+", with sums
            // 10, 3 and 5, and all other columns sum to 0. Saldo is then 10 - 3 + 5 = 12, or 10 -
            // 3 + 0 = 7 when NaoConsiderarPedidosComprasDisponivel is true.
            return query.GroupBy(q => new
            {
                q.CodProdutos,
                q.CodEmpresas,
                q.LoteGrade,
                q.OperadorEstoqueAtual1,
                q.OperadorEstoqueAtual2,
                q.OperadorEstoqueAtual3,
                q.OperadorEstoqueAtual4,
                q.OperadorEstoqueAtual5,
                q.OperadorEstoqueAtual6,
                q.OperadorEstoqueAtual7,
                q.OperadorEstoqueAtual8,
                q.OperadorEstoqueAtual9,
                q.OperadorEstoqueAtual10,
                q.OperadorEstoqueAtual11,
                q.OperadorEstoqueAtual12,
                q.OperadorEstoqueAtual13,
                q.OperadorEstoqueAtual14,
                q.OperadorEstoqueAtual15,
                q.OperadorOrdensServicos,
                q.OperadorPreVenda,
                q.OperadorPedidosCompra,
                q.OperadorPedidosVenda,
                q.OperadorVendaEntregaFutura,
                q.OperadorCompraEntregaFutura,
                q.OperadorProducao,
                q.OperadorProducoes,
                q.OperadorProducoesComponentes,
                q.OperadorProducoesSementesEtapas
            }).Select(g => new Entidades.EstoqueDisponivel
            {
                CodProdutos = g.Key.CodProdutos,
                CodEmpresas = g.Key.CodEmpresas,
                LoteGrade = g.Key.LoteGrade,

                EstoqueAtual1 = g.Sum(x => x.EstoqueAtual1),
                OperadorEstoqueAtual1 = g.Key.OperadorEstoqueAtual1,
                EstoqueAtual2 = g.Sum(x => x.EstoqueAtual2),
                OperadorEstoqueAtual2 = g.Key.OperadorEstoqueAtual2,
                EstoqueAtual3 = g.Sum(x => x.EstoqueAtual3),
                OperadorEstoqueAtual3 = g.Key.OperadorEstoqueAtual3,
                EstoqueAtual4 = g.Sum(x => x.EstoqueAtual4),
                OperadorEstoqueAtual4 = g.Key.OperadorEstoqueAtual4,
                EstoqueAtual5 = g.Sum(x => x.EstoqueAtual5),
                OperadorEstoqueAtual5 = g.Key.OperadorEstoqueAtual5,
                EstoqueAtual6 = g.Sum(x => x.EstoqueAtual6),
                OperadorEstoqueAtual6 = g.Key.OperadorEstoqueAtual6,
                EstoqueAtual7 = g.Sum(x => x.EstoqueAtual7),
                OperadorEstoqueAtual7 = g.Key.OperadorEstoqueAtual7,
                EstoqueAtual8 = g.Sum(x => x.EstoqueAtual8),
                OperadorEstoqueAtual8 = g.Key.OperadorEstoqueAtual8,
                EstoqueAtual9 = g.Sum(x => x.EstoqueAtual9),
                OperadorEstoqueAtual9 = g.Key.OperadorEstoqueAtual9,
                EstoqueAtual10 = g.Sum(x => x.EstoqueAtual10),
                OperadorEstoqueAtual10 = g.Key.OperadorEstoqueAtual10,
                EstoqueAtual11 = g.Sum(x => x.EstoqueAtual11),
                OperadorEstoqueAtual11 = g.Key.OperadorEstoqueAtual11,
                EstoqueAtual12 = g.Sum(x => x.EstoqueAtual12),
                OperadorEstoqueAtual12 = g.Key.OperadorEstoqueAtual12,
                EstoqueAtual13 = g.Sum(x => x.EstoqueAtual13),
                OperadorEstoqueAtual13 = g.Key.OperadorEstoqueAtual13,
                EstoqueAtual14 = g.Sum(x => x.EstoqueAtual14),
                OperadorEstoqueAtual14 = g.Key.OperadorEstoqueAtual14,
                EstoqueAtual15 = g.Sum(x => x.EstoqueAtual15),
                OperadorEstoqueAtual15 = g.Key.OperadorEstoqueAtual15,
                CodOrdensServicosNew = 0,
                OrdensServicos = g.Sum(x => x.OrdensServicos),
                OperadorOrdensServicos = g.Key.OperadorOrdensServicos,
                CodPreVenda = 0,
                PreVenda = g.Sum(x => x.PreVenda),
                OperadorPreVenda = g.Key.OperadorPreVenda,
                CodPedidosItensCompra = 0,
                PedidosCompra = g.Sum(x => x.PedidosCompra),
                OperadorPedidosCompra = g.Key.OperadorPedidosCompra,
                CodPedidosItensVenda = 0,
                PedidosVenda = g.Sum(x => x.PedidosVenda),
                OperadorPedidosVenda = g.Key.OperadorPedidosVenda,
                VendaEntregaFutura = g.Sum(x => x.VendaEntregaFutura),
                OperadorVendaEntregaFutura = g.Key.OperadorVendaEntregaFutura,
                CompraEntregaFutura = g.Sum(x => x.CompraEntregaFutura),
                OperadorCompraEntregaFutura = g.Key.OperadorCompraEntregaFutura,
                Producao = g.Sum(x => x.Producao),
                OperadorProducao = g.Key.OperadorProducao,
                Producoes = g.Sum(x => x.Producoes),
                OperadorProducoes = g.Key.OperadorProducoes,
                ProducoesComponentes = g.Sum(x => x.ProducoesComponentes),
                OperadorProducoesComponentes = g.Key.OperadorProducoesComponentes,
                ProducoesSementesEtapas = g.Sum(x => x.ProducoesSementesEtapas),
                OperadorProducoesSementesEtapas = g.Key.OperadorProducoesSementesEtapas,
                Saldo =
                    (
                    (g.Key.OperadorEstoqueAtual1.Equals("+") ? g.Sum(x => x.EstoqueAtual1) : g.Sum(x => x.EstoqueAtual1) * -1) +
                     (g.Key.OperadorEstoqueAtual2.Equals("+") ? g.Sum(x => x.EstoqueAtual2) : g.Sum(x => x.EstoqueAtual2) * -1) +
                     (g.Key.OperadorEstoqueAtual3.Equals("+") ? g.Sum(x => x.EstoqueAtual3) : g.Sum(x => x.EstoqueAtual3) * -1) +
                     (g.Key.OperadorEstoqueAtual4.Equals("+") ? g.Sum(x => x.EstoqueAtual4) : g.Sum(x => x.EstoqueAtual4) * -1) +
                     (g.Key.OperadorEstoqueAtual5.Equals("+") ? g.Sum(x => x.EstoqueAtual5) : g.Sum(x => x.EstoqueAtual5) * -1) +
                     (g.Key.OperadorEstoqueAtual6.Equals("+") ? g.Sum(x => x.EstoqueAtual6) : g.Sum(x => x.EstoqueAtual6) * -1) +
                     (g.Key.OperadorEstoqueAtual7.Equals("+") ? g.Sum(x => x.EstoqueAtual7) : g.Sum(x => x.EstoqueAtual7) * -1) +
                     (g.Key.OperadorEstoqueAtual8.Equals("+") ? g.Sum(x => x.EstoqueAtual8) : g.Sum(x => x.EstoqueAtual8) * -1) +
                     (g.Key.OperadorEstoqueAtual9.Equals("+") ? g.Sum(x => x.EstoqueAtual9) : g.Sum(x => x.EstoqueAtual9) * -1) +
                     (g.Key.OperadorEstoqueAtual10.Equals("+") ? g.Sum(x => x.EstoqueAtual10) : g.Sum(x => x.EstoqueAtual10) * -1) +
                     (g.Key.OperadorEstoqueAtual11.Equals("+") ? g.Sum(x => x.EstoqueAtual11) : g.Sum(x => x.EstoqueAtual11) * -1) +
                     (g.Key.OperadorEstoqueAtual12.Equals("+") ? g.Sum(x => x.EstoqueAtual12) : g.Sum(x => x.EstoqueAtual12) * -1) +
                     (g.Key.OperadorEstoqueAtual13.Equals("+") ? g.Sum(x => x.EstoqueAtual13) : g.Sum(x => x.EstoqueAtual13) * -1) +
                     (g.Key.OperadorEstoqueAtual14.Equals("+") ? g.Sum(x => x.EstoqueAtual14) : g.Sum(x => x.EstoqueAtual14) * -1) +
                     (g.Key.OperadorEstoqueAtual15.Equals("+") ? g.Sum(x => x.EstoqueAtual15) : g.Sum(x => x.EstoqueAtual15) * -1) +
                     (g.Key.OperadorOrdensServicos.Equals("+") ? g.Sum(x => x.OrdensServicos) : g.Sum(x => x.OrdensServicos) * -1) +
                     (g.Key.OperadorPreVenda.Equals("+") ? g.Sum(x => x.PreVenda) : g.Sum(x => x.PreVenda) * -1) +
                     (!NaoConsiderarPedidosComprasDisponivel ? (g.Key.OperadorPedidosCompra.Equals("+") ? g.Sum(x => x.PedidosCompra) : g.Sum(x => x.PedidosCompra) * -1) : 0) +
                     (g.Key.OperadorPedidosVenda.Equals("+") ? g.Sum(x => x.PedidosVenda) : g.Sum(x => x.PedidosVenda) * -1) +
                     (g.Key.OperadorVendaEntregaFutura.Equals("+") ? g.Sum(x => x.VendaEntregaFutura) : g.Sum(x => x.VendaEntregaFutura) * -1) +
                     (g.Key.OperadorCompraEntregaFutura.Equals("+") ? g.Sum(x => x.CompraEntregaFutura) : g.Sum(x => x.CompraEntregaFutura) * -1) +
                     (g.Key.OperadorProducao.Equals("+") ? g.Sum(x => x.Producao) : g.Sum(x => x.Producao) * -1) +
                     (g.Key.OperadorProducoes.Equals("+") ? g.Sum(x => x.Producoes) : g.Sum(x => x.Producoes) * -1) +
                     (g.Key.OperadorProducoesComponentes.Equals("+") ? g.Sum(x => x.ProducoesComponentes) : g.Sum(x => x.ProducoesComponentes) * -1) +
                     (g.Key.OperadorProducoesSementesEtapas.Equals("+") ? g.Sum(x => x.ProducoesSementesEtapas) : g.Sum(x => x.ProducoesSementesEtapas) * -1)
                     )
            });
        }
    }
}
