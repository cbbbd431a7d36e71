/*
 * Supplies data to the subreports of a local report and builds the list of filter captions printed
 * on it. LocalReport_SubreportProcessing handles the SubreportProcessing event. It matches
 * e.ReportPath and attaches one named ReportDataSource, taken either from a list held in a field
 * of the class or from a Monta/Carrega method fed by a parameter sent from the parent report.
 * filtros.Analise decides which branch of subreports is served, and the later checks run whatever
 * its value. CarregaFiltros rebuilds listFiltros from filtros, and the "Filtro" subreport receives
 * that field as it stands, so CarregaFiltros must run before rendering.
 */
using Microsoft.Reporting.WebForms;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Entity;
using System.Data.Entity.Infrastructure;
using System.Linq;
using System.Linq.Expressions;
using System.Xml.Serialization;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes
{
    public partial class Movimentacoes
    {
        #region Atualiza Relatorio
        /// <summary>
        /// The report engine raises this once per subreport instance, so a subreport nested in a
        /// repeating parent row arrives here once per row, with that row's parameter values. Each
        /// call adds at most one data source, because at most one ReportPath check can match.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            // Any value other than "N", "P" or "C" skips all three branches, but the checks after
            // them still run.
            if (filtros.Analise == "N")
            {
                // Reset on every call, so a note code read for one subreport never carries over to
                // the next event.
                int codNotas = 0;

                if (e.ReportPath == "MovimentacoesNotas")
                {
                    e.DataSources.Add(new ReportDataSource("MV_MovimentacoesNotas", listaMovimentacoesNotas));
                }

                if (e.ReportPath == "MovimentacoesNotasItens")
                {
                    // Each instance of this subreport gets the note code of its parent row through
                    // the first value of the CodNotas parameter.
                    codNotas = e.Parameters["CodNotas"].Values[0].Int();

                    // The full item list is filtered in memory for each instance; with items whose
                    // CodNotas are 5, 5 and 7 and codNotas = 7, one item is passed on. ToList
                    // hands the engine a concrete list rather than a deferred query.
                    var listaMovimentacoesItens2 = listaMovimentacoesItens.Where(x => x.CodNotas == codNotas).ToList();
                    e.DataSources.Add(new ReportDataSource("MV_MovimentacoesItens", listaMovimentacoesItens2));
                }

                if (e.ReportPath == "MovimentacoesFormasPagamento")
                {
                    codNotas = e.Parameters["CodNotas"].Values[0].Int();

                    // Unlike the items, payment forms are built afresh on each call, so this work
                    // repeats once for every note rendered.
                    var listaMovimentacoesFormasPagamento2 = MontaMovimentacoesFormasPagamento(codNotas);
                    e.DataSources.Add(new ReportDataSource("MV_MovimentacoesFormasPagamento", listaMovimentacoesFormasPagamento2));
                }

                // Uses the same data source name as the per-note subreport but passes the
                // precomputed summary list, so both subreports are bound to the same dataset
                // shape.
                if (e.ReportPath == "ResumoFormasPagamento")
                    e.DataSources.Add(new ReportDataSource("MV_MovimentacoesFormasPagamento", listaResumoFormasPagamento));

                if (e.ReportPath == "MovimentacoesCentroCusto")
                {
                    codNotas = e.Parameters["CodNotas"].Values[0].Int();
                    // Cost centers are also built per note on each call from the note code.
                    e.DataSources.Add(new ReportDataSource("MV_MovimentacoesCentroCusto", MontaMovimentacoesCentroCusto(codNotas)));
                }
            }
            else if (filtros.Analise == "P")
            {
                // Top-level product list for this mode; the per-product subreports below receive a
                // product code from its rows.
                if (e.ReportPath == "MovimentacoesProdutos")
                    e.DataSources.Add(new ReportDataSource("MV_MovimentacoesProdutos", listaMovimentacoesProdutos));

                if (e.ReportPath == "MovimentacoesProdutosNotasItens")
                {
                    var CodProdutos = e.Parameters["CodProdutos"].Values[0].Int();

                    // Same in-memory filtering as the note branch, keyed on the product code
                    // instead of the note code.
                    var listaMovimentacoesItens2 = listaMovimentacoesItens.Where(x => x.CodProdutos == CodProdutos).ToList();
                    e.DataSources.Add(new ReportDataSource("MV_MovimentacoesItens", listaMovimentacoesItens2));
                }

                if (e.ReportPath == "ResumoGradesProduto")
                {
                    var CodProdutos = e.Parameters["CodProdutos"].Values[0].Int();

                    // Grade summary for one product, built on each call from the CodProdutos
                    // parameter.
                    var listaMovimentacoesGrades2 = MontaResumoGrades(CodProdutos).ToList();
                    e.DataSources.Add(new ReportDataSource("MV_ResumoGrades", listaMovimentacoesGrades2));
                }
            }
            else if (filtros.Analise == "C")
            {
                if (e.ReportPath == "MovimentacoesClientes")
                    e.DataSources.Add(new ReportDataSource("MV_MovimentacoesClientes", listaMovimentacoesClientes));

                if (e.ReportPath == "MovimentacoesClientesNotasItens")
                {
                    var CodClientes = e.Parameters["CodClientes"].Values[0].Int();

                    var listaMovimentacoesItens2 = listaMovimentacoesItens.Where(x => x.CodClientes == CodClientes).ToList();
                    e.DataSources.Add(new ReportDataSource("MV_MovimentacoesItens", listaMovimentacoesItens2));
                }
            }

            // Served whatever the Analise value, and passes 0 in place of the product code used by
            // ResumoGradesProduto.
            if (e.ReportPath == "ResumoProdutosGrades")
            {
                var listaMovimentacoesGrades2 = MontaResumoGrades(0);
                e.DataSources.Add(new ReportDataSource("MV_ResumoGrades", listaMovimentacoesGrades2));
            }

            if (e.ReportPath == "MovimentacoesLotes")
            {
                // This subreport is reached from item rows and from product rows, so both
                // parameters are read and the caller sets the one that applies.
                var CodNotasItens = e.Parameters["CodNotasItens"].Values[0].Int();
                var CodProdutos = e.Parameters["CodProdutos"].Values[0].Int();

                // Starts empty so a data source is always added; when neither code is positive the
                // subreport still binds and shows no rows.
                var listaMovimentacoesLotes = new List<MV_MovimentacoesLotes>();
                // The item code takes precedence: with CodNotasItens = 0 and CodProdutos = 12 the
                // product summary for 12 is used, and with CodNotasItens = 3 the product code is
                // ignored.
                if (CodNotasItens > 0) listaMovimentacoesLotes = MontaMovimentacoesLotes(CodNotasItens);
                else if (CodProdutos > 0) listaMovimentacoesLotes = MontaMovimentacoesLotesResumoProdutos(CodProdutos);
                e.DataSources.Add(new ReportDataSource("MV_MovimentacoesLotes", listaMovimentacoesLotes));
            }

            // Built on each request, while most of the summaries below come from fields already
            // holding their lists.
            if (e.ReportPath == "ResumoNaturezas")
                e.DataSources.Add(new ReportDataSource("MV_ResumoNaturezas", MontaResumoNaturezas()));

            if (e.ReportPath == "ResumoProdutos")
                e.DataSources.Add(new ReportDataSource("MV_ResumoProdutos", listaResumoProdutos));

            // Also computed at request time rather than read from a field.
            if (e.ReportPath == "ResumoCentrosCusto")
                e.DataSources.Add(new ReportDataSource("MV_ResumoCentrosCusto", CarregaResumoCentroCusto()));

            if (e.ReportPath == "ResumoCategoriaProdutos")
                e.DataSources.Add(new ReportDataSource("MV_ResumoCategoriaProdutos", listaResumoCategoriaProdutos));

            if (e.ReportPath == "ResumoVendedores")
                e.DataSources.Add(new ReportDataSource("MV_ResumoVendedores", listaResumoVendedores));

            if (e.ReportPath == "ResumoClientesSemVenda")
                e.DataSources.Add(new ReportDataSource("MV_ResumoClientesSemVenda", listaClientesSemVenda));

            if (e.ReportPath == "ResumoTabelaPreco")
                e.DataSources.Add(new ReportDataSource("MV_ResumoTabelaPreco", listaResumoTabelaPreco));

            if (e.ReportPath == "ResumoMarcas")
                e.DataSources.Add(new ReportDataSource("MV_ResumoMarcas", listaResumoMarcas));

            if (e.ReportPath == "ResumoGrupos")
                e.DataSources.Add(new ReportDataSource("MV_ResumoGrupos", listaResumoGrupos));

            if (e.ReportPath == "ResumoGrupoSimilaridade")
                e.DataSources.Add(new ReportDataSource("MV_ResumoGrupoSimilaridade", listaResumoGrupoSimilaridade));

            if (e.ReportPath == "ResumoCondicoesPagamento")
                e.DataSources.Add(new ReportDataSource("MV_ResumoCondicoesPagamento", listaResumoCondicoesPagamento));

            // Passes listFiltros as it stands, so CarregaFiltros must have run before the report
            // is rendered.
            if (e.ReportPath == "Filtro")
                e.DataSources.Add(new ReportDataSource("Filtro", listFiltros));
        }
        #endregion

        #region Métodos privados
        /// <summary>
        /// Appends one caption/value row; the order of calls in CarregaFiltros is the order the
        /// rows appear in.
        /// </summary>
        private void AdicionaFiltro(string filtroDescricao, string filtroValor)
        {
            listFiltros.Add(new Filtro(filtroDescricao, filtroValor));
        }

        /// <summary>
        /// Uses the date-range form of Filtro, and either bound may be null.
        /// </summary>
        private void AdicionaFiltroData(string filtroDescricao, DateTime? DataInicial, DateTime? DataFinal)
        {
            listFiltros.Add(new Filtro(filtroDescricao, DataInicial, DataFinal));
        }

        /// <summary>
        /// Replaces the list instead of clearing it, so calling this again never duplicates rows.
        /// Each filter adds a row only when it is active. For list filters the check is on the code
        /// list, while the text shown joins the matching description list with commas, for example
        /// descriptions "A" and "B" become "A,B".
        /// </summary>
        private void CarregaFiltros()
        {
            listFiltros = new List<Filtro>();

            if (filtros.CodEmpresas != null && filtros.CodEmpresas.Count > 0) AdicionaFiltro("Empresa(s):", string.Join(",", filtros.Empresas));
            if (filtros.CodPlanoContas != null && filtros.CodPlanoContas.Count > 0) AdicionaFiltro("Plano(s) de Contas:", string.Join(",", filtros.PlanoContas));
            if (filtros.CodClientes != null && filtros.CodClientes.Count > 0) AdicionaFiltro("Cliente(s):", string.Join(",", filtros.Clientes));
            // Single-valued filters count as active only when their code is greater than zero.
            if (filtros.CodClientesInscricoes > 0) AdicionaFiltro("Inscrição Estadual:", filtros.ClientesInscricoes);
            if (filtros.ListaEstados.Any()) AdicionaFiltro("Estado:", string.Join(",", filtros.ListaEstados));
            if (filtros.CodCidades != null && filtros.CodCidades.Count > 0) AdicionaFiltro("Cidade(s):", string.Join(",", filtros.Cidades));
            if (filtros.CodTipologia != null && filtros.CodTipologia.Count > 0) AdicionaFiltro("Regiões:", string.Join(",", filtros.Tipologia));
            if (filtros.CodClientesAtividades != null && filtros.CodClientesAtividades.Count > 0) AdicionaFiltro("Atividade(s):", string.Join(",", filtros.ClientesAtividades));
            if (filtros.CodCategorias > 0) AdicionaFiltro("Categoria:", filtros.Categorias);
            if (filtros.CodProdutosGrupos != null && filtros.CodProdutosGrupos.Count > 0) AdicionaFiltro("Grupo(s):", string.Join(",", filtros.ProdutosGrupos));
            if (filtros.CodProdutos != null && filtros.CodProdutos.Count > 0) AdicionaFiltro("Produto(s):", string.Join(",", filtros.Produtos));
            if (!string.IsNullOrEmpty(filtros.GrupoSimilaridade)) AdicionaFiltro("Grupo Similaridade do Produto:", filtros.GrupoSimilaridade);
            if (filtros.CodProdutosMarcas != null && filtros.CodProdutosMarcas.Count > 0) AdicionaFiltro("Marca(s):", string.Join(",", filtros.ProdutosMarcas));
            if (filtros.CodCulturas > 0) AdicionaFiltro("Cultura:", filtros.Culturas);
            // The null-conditional checks let this row be skipped when filtros or its list is null
            // as well as when the list is empty.
            if (filtros?.CondicoesPagamentos?.Any() == true) AdicionaFiltro("Condições de Pagamento(s):", string.Join(",", filtros.CondicoesPagamentos));
            if (filtros.CodFuncionarios != null && filtros.CodFuncionarios.Count > 0) AdicionaFiltro("Funcionário(s):", string.Join(",", filtros.Funcionarios));
            if (filtros.CodGerentes != null && filtros.CodGerentes.Count > 0) AdicionaFiltro("Gerentes(s):", string.Join(",", filtros.Gerentes));
            if (filtros.FuncionariosAuxiliar != null && filtros.FuncionariosAuxiliar.Count > 0) AdicionaFiltro("Funcionário(s) Auxiliar(es):", string.Join(",", filtros.FuncionariosAuxiliar));
            if (!string.IsNullOrEmpty(filtros.ObservacoesNF)) AdicionaFiltro("Observações Produto NF:", filtros.ObservacoesNF);
            if (!string.IsNullOrEmpty(filtros.Especie)) AdicionaFiltro("Espécie:", filtros.Especie);
            if (!string.IsNullOrEmpty(filtros.Serie)) AdicionaFiltro("Série:", filtros.Serie);
            if (filtros.CFOP != null && filtros.CFOP.Count > 0) AdicionaFiltro("CFOP:", string.Join(",", filtros.CFOP));
            if (filtros.NumeroNF != null && filtros.NumeroNF.Count > 0) AdicionaFiltro("Número NF:", string.Join(",", filtros.NumeroNF));
            if (!string.IsNullOrEmpty(filtros.CST)) AdicionaFiltro("CST:", filtros.CST);
            // These rows are governed by explicit Filtrar flags rather than by the value itself,
            // and the text comes from a separate description property.
            if (filtros.FiltrarPisCofins) AdicionaFiltro("PIS/COFINS:", filtros.PisCofinsDescricao);
            if (filtros.FiltrarTipoNota) AdicionaFiltro("Tipo:", filtros.TipoNotaDescricao);
            if (!string.IsNullOrEmpty(filtros.Situacao)) AdicionaFiltro("Situação:", filtros.SituacaoDescricao);
            // "S" shows "Sim"; any other non-empty value shows "Não".
            if (!string.IsNullOrEmpty(filtros.EmissaoPropria)) AdicionaFiltro("Emissão Própria:", filtros.EmissaoPropria == "S" ? "Sim" : "Não");
            // TipoPessoa true shows "Jurídica" and false shows "Física", but only when
            // FiltrarTipoPessoa is set.
            if (filtros.FiltrarTipoPessoa) AdicionaFiltro("Tipo de Pessoa:", filtros.TipoPessoa ? "Jurídica" : "Física");
            if (filtros.FiltrarAssociado) AdicionaFiltro("Associado:", filtros.Associado ? "Sim" : "Não");
            if (filtros.CodTerminal > 0) AdicionaFiltro("Terminal PDV:", filtros.CodTerminal.ToString());
            if (filtros.Safra > 0) AdicionaFiltro("Safra:", filtros.Safra.ToString());
            if (filtros.Transportadores != null && filtros.Transportadores.Count > 0) AdicionaFiltro("Transportador:", string.Join(",", filtros.Transportadores));
            if (filtros.CodNaturezaOperacao != null && filtros.CodNaturezaOperacao.Count > 0) AdicionaFiltro("Natureza(s):", string.Join(",", filtros.NaturezaOperacao));
            if (filtros.CodClientesEnderecos > 0) AdicionaFiltro("Endereço Cliente:", filtros.ClientesEnderecos);
            // The period row is always added, even without dates; both bounds go through their
            // string form and DateNull before being stored.
            AdicionaFiltroData("Período:", filtros.DataInicial.ToString().DateNull(), filtros.DataFinal.ToString().DateNull());

            if (!string.IsNullOrEmpty(filtros.Lote)) AdicionaFiltro("Lote:", filtros.Lote);
            // The check is on CentrosCusto, but the text shown is the prebuilt
            // DescricaoCentrosCusto.
            if (filtros.CentrosCusto != null && filtros.CentrosCusto.Count > 0) AdicionaFiltro("Centro de Custo:", filtros.DescricaoCentrosCusto);
            // Looks up the description in the database at this point; FirstOrDefault yields null
            // when no row has that code, and the row is still added.
            if (filtros.CodAplicacao > 0) AdicionaFiltro("Aplicação:", _db.TAB_Aplicacoes.Where(ap => ap.Cod == filtros.CodAplicacao).Select(ap => ap.Descricao).FirstOrDefault());
        }
        #endregion
    }
}
