/*
 * Builds raw SQL Server text and runs it through _db.Database.SqlQuery to produce one
 * financial-analysis row per customer. CarregarDados nests the SQL fragments returned by
 * Financeiro as correlated subqueries in an inner select. It computes percentages in an outer
 * select, adds WHERE clauses taken from Filtros and one ORDER BY, and after the query clamps
 * negative credit balances to zero. ConsultarSaldoLimiteCredito reuses the same credit-limit
 * fragment to read only Cod and SaldoLimiteCredito for a list of customers, 500 codes per query.
 * Both methods share the context in _db, and CarregarDados writes DiasInadimplencia and
 * CodEmpresas back into the Filtros it receives.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.AnaliseFinanceiraCliente.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.AnaliseFinanceiraCliente
{
    public class ConsultarAnaliseFinanceiraCliente
    {
        /// <summary>
        /// Objeto de conexão com a base de dados principal com as entidades da base de dados
        /// </summary>
        private ERP.Dominio.Repositorio.DataBaseEntities _db;
        /// <summary>
        /// When a context is passed, every query runs on the caller's DataBaseEntities; otherwise
        /// the instance creates its own.
        /// </summary>
        public ConsultarAnaliseFinanceiraCliente(Repositorio.DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new Repositorio.DataBaseEntities();
        }

        /// <summary>
        /// Consultar análise financeira cliente com base nos filtros da tela fornecidos
        /// </summary>
        /// <param name="filtros">Objeto contendo filtros para realizar a consulta</param> 
        /// <param name="ordem">A ordem que os dados devem ser apresentados (Cod, Cliente, TotalVendas, DataUltimaVenda, SaldoContasReceber, SaldoContasReceberVencidas).</param>
        /// <param name="direcaoOrdem">A direção da ordem da coluna definida na variável "ordem".</param>
        /// <returns>Dados da análise financeira dos clientes.</returns>
        public List<MV_AnaliseFinanceiraCliente> CarregarDados(Filtros filtros, string ordem = "", System.Web.UI.WebControls.SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending)
        {
            StringBuilder consultaSql = new StringBuilder();
            List<object> parametros = new List<object>();
            Financeiro objFinanceiro = new Financeiro();
            // The converted count is stored back into filtros. Calling CarregarDados again with
            // the same Filtros, still marked Uteis, converts the already converted value a second
            // time.
            if (filtros.TipoDiasToleranciaAtrasoTitulos == Entidades.Enumerados.TipoDiasToleranciaAtrasoTitulos.Uteis)
            {
                filtros.DiasInadimplencia = DateHelper.DiasCorridos(DateTime.Today, filtros.DiasInadimplencia, true);
            }
            DateTime DataInadimplencia = DateTime.Today.AddDays(filtros.DiasInadimplencia * -1);

            // CodEmpresas and CodClientes must not be null, since Count is called on both. An
            // empty company list is replaced, inside filtros, by the companies Permissao returns
            // for 0.
            if (filtros.CodEmpresas.Count == 0)
            {
                var empresas = new Permissao(_db).Empresas(0);
                filtros.CodEmpresas = empresas.ToList();
            }

            int codSituacaoFinanceiraInadimplente;
            codSituacaoFinanceiraInadimplente = ConversorHelper.Int(_db.ConfGeral.AnaliseIndicadorTitulosVencidosCliente);
            if (codSituacaoFinanceiraInadimplente == 1)
                codSituacaoFinanceiraInadimplente = 4;
            else
                codSituacaoFinanceiraInadimplente = 2;

            // The outer select derives the percentages from the inner columns. For example, 7
            // titles paid on time out of 9 overdue gives 700 / 9, cast to 77. PercentualPontualidade
            // is 0 when TotalTitulosVencidos is 0; PercentualInadimplencia is 0 when
            // TotalTitulosVencidosNaoPagos is 0.
            consultaSql.AppendLine(" select   Cod, Cliente,  TotalVendas, DataUltimaVenda, SaldoContasReceber, SaldoContasReceberVencidas,   SaldoLimiteCredito,  TotalTitulosVencidosPagosEmDia, PrazoMedioRecebimento,");
            consultaSql.AppendLine(" Cast( Case WHEN TotalTitulosVencidos > 0  ");
            consultaSql.AppendLine("  Then TotalTitulosVencidosPagosEmDia * 100 / TotalTitulosVencidos "); // Apurar % de títulos pagos em dia, dentre todos os títulos vencidos 
            consultaSql.AppendLine("  Else 0 End as integer)  as PercentualPontualidade,  ");
            consultaSql.AppendLine("  Cast(Case WHEN TotalTitulosVencidosNaoPagos > 0  ");
            consultaSql.AppendLine("  Then  TotalTitulosVencidosNaoPagos * 100 / TotalTitulosVencidos "); // Apurar % de títulos pagos em atraso, dentre todos os títulos vencidos
            consultaSql.AppendLine("  Else 0 End as integer)  as PercentualInadimplencia , ");
            consultaSql.AppendLine(" PrazoMedioVendas,  TelefoneCliente, ObservacaoCliente, Bloqueado , DataBloqueio,  TipoPessoa from ( ");
            // The left join yields one row per receivable title. Every selected column depends
            // only on c, so distinct collapses these back to one row per customer.
            consultaSql.AppendLine(" select  distinct  c.Cod as Cod, c.Descricao as Cliente, ");
            // Each Financeiro fragment is wrapped in parentheses as a scalar subquery on c.Cod;
            // isnull turns an empty result into 0 before the cast to decimal(20,2).
            consultaSql.AppendLine(" Cast(isnull(( " + objFinanceiro.SqlTotalNotasPeriodo("c.Cod", 1, "", "") + "), 0 ) as decimal(20,2))  as TotalVendas, ");
            consultaSql.AppendLine(" ( " + objFinanceiro.SqlDataUltimaVenda(filtros.CodEmpresas, "c.Cod") + " ) as DataUltimaVenda, ");
            consultaSql.AppendLine(" Cast(isnull(( " + objFinanceiro.SqlSaldoDevedor("c.Cod", "R", 0, 0, "", false, -1, "", false, true, "", "", true, false, 0) + "),0)as decimal(20,2))  as SaldoContasReceber,  ");
            consultaSql.AppendLine(" Cast(isnull(( " + objFinanceiro.SqlSaldoDevedor("c.Cod", "R", codSituacaoFinanceiraInadimplente, 0, "", false, -1, "", false, true, "", "", true, false, 0) + " ),0) as decimal(20,2)) as SaldoContasReceberVencidas,  ");

            consultaSql.AppendLine(" Cast(isnull((" + objFinanceiro.SqlSaldoLimiteCredito("c.Cod", 0, "", "", "", "c.LimiteCredito", "c.CodClientesGrupoEconomico", "c.ValidadeLimiteCredito") + " ),0) as decimal(20,2)) as SaldoLimiteCredito, ");
            consultaSql.AppendLine(" (isnull(( " + objFinanceiro.SQLTotalTitulosVencidosPagosEmDia("R", "c.Cod", "") + "),0)) as TotalTitulosVencidosPagosEmDia, ");
            // TotalTitulosVencidosNaoPagos and TotalTitulosVencidos are not in the outer select
            // list; they only feed the two percentage expressions.
            consultaSql.AppendLine(" (isnull((" + objFinanceiro.SqlTotalTitulosVencidosNaoPagos("c.Cod", "R", "") + "),0)) as TotalTitulosVencidosNaoPagos, ");
            consultaSql.AppendLine(" (isnull((" + objFinanceiro.SqlTotalTitulosVencidos("c.Cod", "R", "") + "),0)) as TotalTitulosVencidos, ");

            consultaSql.AppendLine(" isnull(( " + objFinanceiro.SqlPrazoMedioNotas("c.Cod", "R", "P", "", "") + " ),0) as PrazoMedioRecebimento,  ");
            consultaSql.AppendLine(" isnull(( " + objFinanceiro.SqlPrazoMedioNotas("c.Cod", "R", "V", "", "") + " ),0) as PrazoMedioVendas,  ");
            consultaSql.AppendLine(" isnull((Select top 1 tel.Descricao From TAB_Telefones tel Where tel.CodCadastro = c.Cod And tel.Tabela = 'TAB_Clientes'), '') as  TelefoneCliente, ");
            consultaSql.AppendLine(" isnull(c.ObservacaoFinanceira,'') as ObservacaoCliente, ");
            consultaSql.AppendLine(" isnull(c.Bloqueado,0) as Bloqueado , ");
            consultaSql.AppendLine(" c.DataBloqueio as DataBloqueio, ");
            consultaSql.AppendLine(" convert(tinyint,isnull(c.TipoPessoa,0)) as TipoPessoa ");

            consultaSql.AppendLine("  from tab_clientes c left join TAB_FinanceiroTitulos tit on tit.CodClientes = c.cod and tit.Tipo = 'R' ");
            if (filtros.CodEmpresas.Count() > 0)
            {
                consultaSql.AppendLine(" where tit.codEmpresas in (" + string.Join(",", filtros.CodEmpresas.ToArray()) + " ) ");
            }
            else
            {
                consultaSql.AppendLine(" where 1 = 1 ");
            }
            if (filtros.CodFuncionario > 0)
            {
                consultaSql.AppendLine(" and c.CodVendedores = " + filtros.CodFuncionario.ToString());
            }
            if (filtros.SituacaoCliente == Entidades.Enumerados.SituacaoCliente.Inadimplente)
            {
                // DataInadimplencia.ToString() follows the current culture, while SQL Server style
                // 103 reads day/month/year. With distinct, a customer is listed when at least one
                // unpaid receivable is due before the cutoff.
                consultaSql.AppendLine(" and tit.DataPagamento is null and  tit.DataVencimento < convert(datetime, '" + DataInadimplencia.ToString() + "', 103) ");
            }
            if (filtros.Status == Entidades.Enumerados.Status.Bloqueados)
            {
                consultaSql.AppendLine(" and c.Bloqueado = 1 ");
                // DataInicial and DataFinal must be non-null, because Equals is called on them; an
                // empty string turns the bound off. They are sent as SqlParameters and read with
                // style 103. They filter the blocking date only when Status is Bloqueados.
                if (!filtros.DataInicial.Equals(""))
                {
                    consultaSql.AppendLine(" and c.DataBloqueio >= convert(datetime, @DataInicial, 103) ");
                    parametros.Add(new SqlParameter("@DataInicial", filtros.DataInicial));
                }
                if (!filtros.DataFinal.Equals(""))
                {
                    consultaSql.AppendLine(" and c.DataBloqueio <= convert(datetime, @DataFinal, 103) ");
                    parametros.Add(new SqlParameter("@DataFinal", filtros.DataFinal));
                }
            }
            else if (filtros.Status == Entidades.Enumerados.Status.Desbloqueados)
            {
                consultaSql.AppendLine(" and c.Bloqueado = 0 ");
            }
            // With TipoPessoa Ambos, neither this condition nor the next one is added.
            if (filtros.TipoPessoa == Entidades.Enumerados.TipoPessoa.Fisica)
            {
                consultaSql.AppendLine(" and c.TipoPessoa = 0 ");
            }
            if (filtros.TipoPessoa == Entidades.Enumerados.TipoPessoa.Juridica)
            {
                consultaSql.AppendLine(" and c.TipoPessoa = 1 ");
            }
            if (filtros.CodClientes.Count() > 0)
            {
                consultaSql.AppendLine(" and c.Cod in (" + string.Join(",", filtros.CodClientes.ToArray()) + " ) ");
            }
            // Closing the derived table as t lets the ORDER BY below use the outer aliases.
            consultaSql.AppendLine(" ) t ");
            // Only these six column names can reach the ORDER BY. An empty or unknown ordem falls
            // to the default, which sorts by SaldoContasReceberVencidas descending whatever
            // direcaoOrdem says.
            switch (ordem)
            {
                case "Cod":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                    {
                        consultaSql.AppendLine("ORDER BY Cod");
                    }
                    else
                    {
                        consultaSql.AppendLine(" ORDER BY Cod DESC");
                    }
                    break;

                case "Cliente":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                    {
                        consultaSql.AppendLine("ORDER BY Cliente");
                    }
                    else
                    {
                        consultaSql.AppendLine(" ORDER BY Cliente DESC");
                    }
                    break;

                case "TotalVendas":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                    {
                        consultaSql.AppendLine("ORDER BY TotalVendas");
                    }
                    else
                    {
                        consultaSql.AppendLine(" ORDER BY TotalVendas DESC");
                    }
                    break;

                case "DataUltimaVenda":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                    {
                        consultaSql.AppendLine("ORDER BY DataUltimaVenda");
                    }
                    else
                    {
                        consultaSql.AppendLine(" ORDER BY DataUltimaVenda DESC");
                    }
                    break;

                case "SaldoContasReceber":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                    {
                        consultaSql.AppendLine("ORDER BY SaldoContasReceber");
                    }
                    else
                    {
                        consultaSql.AppendLine(" ORDER BY SaldoContasReceber DESC");
                    }
                    break;

                case "SaldoContasReceberVencidas":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                    {
                        consultaSql.AppendLine("ORDER BY SaldoContasReceberVencidas");
                    }
                    else
                    {
                        consultaSql.AppendLine(" ORDER BY SaldoContasReceberVencidas DESC");
                    }
                    break;

                default:
                    consultaSql.AppendLine(" ORDER BY SaldoContasReceberVencidas DESC");
                    break;
            }

            // Rows map to MV_AnaliseFinanceiraCliente by column name, so renaming a select alias
            // requires the same rename on the property.
            List<MV_AnaliseFinanceiraCliente> analiseFinanceiraCliente = _db.Database.SqlQuery<MV_AnaliseFinanceiraCliente>(consultaSql.ToString(), parametros.ToArray()).ToList();


            // The clamp happens in memory after the query, so the SQL still sees negative credit
            // balances. It does not change the row order, because no ORDER BY case uses
            // SaldoLimiteCredito.
            foreach (MV_AnaliseFinanceiraCliente analise in analiseFinanceiraCliente)
            {
                if (analise.SaldoLimiteCredito < 0)
                {
                    analise.SaldoLimiteCredito = 0;
                }
            }
            return analiseFinanceiraCliente;
        }

        /// <summary>
        /// Only Cod and SaldoLimiteCredito are filled; every other property keeps its default.
        /// Unlike CarregarDados, negative balances are returned unchanged. An empty codClientes
        /// gives zero blocks, no query and an empty list.
        /// </summary>
        public List<MV_AnaliseFinanceiraCliente> ConsultarSaldoLimiteCredito(List<int> codClientes)
        {
            var regraFinanceiro = new Financeiro();
            StringBuilder s = new StringBuilder();
            s.AppendLine(" select Cod, SaldoLimiteCredito from ( ");
            s.AppendLine(" select  distinct  c.Cod as Cod, ");
            s.AppendLine(" Cast(isnull((" + regraFinanceiro.SqlSaldoLimiteCredito("c.Cod", 0, "", "", "", "c.LimiteCredito", "c.CodClientesGrupoEconomico", "c.ValidadeLimiteCredito") + " ),0) as decimal(20,2)) as SaldoLimiteCredito ");
            // The derived table is closed here so that the WHERE added per block filters on the
            // outer Cod.
            s.AppendLine(" from tab_clientes c left join TAB_FinanceiroTitulos tit on tit.CodClientes = c.cod and tit.Tipo = 'R')t ");
            int cont = 0;
            int lenBloco = 500; // Quantidade de clientes consultados em cada bloco
            // This is ceiling division. For example, 1201 codes give 1201 / 500 = 2 with remainder
            // 201, so 3 blocks, while exactly 1000 codes give 2.
            int lenArrayLength = codClientes.Count() % lenBloco == 0 ? (codClientes.Count() / lenBloco) : (codClientes.Count() / lenBloco) + 1;
            List<MV_AnaliseFinanceiraCliente> analiseFinanceiraClientes = new List<MV_AnaliseFinanceiraCliente>();
            var sql = s.ToString();
            while (cont < lenArrayLength)
            {
                // Block cont skips cont * 500 codes. In the 1201 example, the third block takes
                // the last 201 codes.
                var codClientesParaProcessar = codClientes.Skip(cont * lenBloco).Take(lenBloco).ToList();
                string stringCodClientes = string.Join(",", codClientesParaProcessar);
                string sqlBloco = sql + " where Cod in (" + stringCodClientes + ")";
                // Results are appended in block order. Codes missing from tab_clientes return no
                // row, and a code repeated within one block returns once because of IN, but once
                // per block when the repeats fall in different blocks.
                analiseFinanceiraClientes.AddRange(_db.Database.SqlQuery<MV_AnaliseFinanceiraCliente>(sqlBloco).ToList());
                cont++;
            }
            return analiseFinanceiraClientes;
        }
    }
}
