using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendedores
{
    public partial class Vendedores
    {
        #region Dados

        /// <summary>
        /// Invoice lines of the filter's companies and period whose operation type the user may
        /// see: sales (goods or services) and returns of sales (incoming returns).
        /// </summary>
        private IQueryable<Repositorio.ModelERP.V_Notas> NotasPeriodo()
        {
            DateTime inicio = filtros.DataInicial.Date;
            DateTime fim = filtros.DataFinal.Date.AddDays(1);
            return db.V_Notas.Where(nt => filtros.CodEmpresas.Contains(nt.CodEmpresas)
                && nt.DataEmissao >= inicio && nt.DataEmissao < fim
                && !filtrosNaturezasBloqueadas.Contains(nt.CodNaturezaOperacao ?? 0)
                && (nt.VendaMercadorias == true || nt.PrestacaoServicos == true || (nt.DevolucaoNotaOrigem == true && nt.Tipo == false)));
        }

        /// <summary>
        /// Whether a salesperson's line may be shown: the user's employee permission (code 0 is
        /// what has no salesperson) and, when managers are chosen, a salesperson whose employee
        /// record names one of them.
        /// </summary>
        private bool VendedorPermitido(int codVendedores)
        {
            if (PermissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados
                && !PermissaoFuncionarios.CodFuncionarios.Contains(codVendedores))
                return false;
            if (PermissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios
                && PermissaoFuncionarios.CodFuncionarios.Contains(codVendedores))
                return false;
            if (filtros.CodGerentes.Count > 0)
            {
                var funcionario = dadosFuncionarios.FirstOrDefault(x => x.Cod == codVendedores);
                return funcionario != null && filtros.CodGerentes.Contains(funcionario.CodGerente);
            }
            return true;
        }

        /// <summary>
        /// Sales and returns per salesperson, at the average cost or the average commercial value
        /// of the invoices as the filter's cost type says.
        /// </summary>
        private void GerarDadosVNotas()
        {
            bool custoMedio = filtros.TipoCusto != TipoCusto.ValorMedioComercialNota;
            dadosVNotas = (from nt in NotasPeriodo()
                           group nt by nt.CodVendedor ?? 0 into g
                           select new MV_VNotas
                           {
                               CodVendedores = g.Key,
                               Valor = g.Sum(x => x.Valor) ?? 0,
                               ValorDevolucao = g.Sum(x => x.ValorDevolucao) ?? 0,
                               Custo = (custoMedio ? g.Sum(x => x.CustoMedio) : g.Sum(x => x.ValorMedioComercial)) ?? 0,
                               CustoDevolucao = (custoMedio ? g.Sum(x => x.CustoMedioDevolucao) : g.Sum(x => x.ValorMedioComercialDevolucao)) ?? 0
                           }).ToList();
        }

        /// <summary>
        /// Average term of each salesperson's sales invoices, weighted by the invoices' value.
        /// </summary>
        private void GerarDadosPrazoMedio()
        {
            var notas = NotasPeriodo().Where(nt => nt.DevolucaoNotaOrigem != true).Select(nt => new { nt.CodNotas, CodVendedores = nt.CodVendedor ?? 0 }).Distinct();
            var prazos = (from nt in notas
                          join pm in db.V_NotasPrazoMedio on nt.CodNotas equals pm.Cod
                          select new { nt.CodVendedores, Valor = pm.Valor ?? 0, PrazoMedio = pm.PrazoMedio ?? 0 }).ToList();

            dadosPrazoMedio = prazos.GroupBy(x => x.CodVendedores).Select(g => new MV_PrazoMedio
            {
                CodVendedores = g.Key,
                PrazoMedio = g.Sum(x => x.Valor) == 0 ? 0 : decimal.Round(g.Sum(x => x.PrazoMedio * x.Valor) / g.Sum(x => x.Valor), 2)
            }).ToList();
        }

        /// <summary>
        /// Each salesperson's open receivables of the filter's companies (value less what was
        /// paid) and, of them, those past due today.
        /// </summary>
        private void GerarDadosTitulos()
        {
            DateTime hoje = DateTime.Today;
            dadosTitulos = (from tit in db.TAB_FinanceiroTitulos
                            where tit.Tipo == "R" && tit.DataPagamento == null && filtros.CodEmpresas.Contains(tit.CodEmpresas ?? 0)
                            group tit by tit.CodVendedores ?? 0 into g
                            select new MV_Titulos
                            {
                                CodVendedores = g.Key,
                                ValorAberto = g.Sum(x => (x.Valor ?? 0) - (x.ValorPago ?? 0)),
                                ValorVencido = g.Sum(x => x.DataVencimento < hoje ? (x.Valor ?? 0) - (x.ValorPago ?? 0) : 0)
                            }).ToList();
        }

        /// <summary>
        /// How many sales invoices each salesperson issued in the period, and to how many clients.
        /// </summary>
        private void GerarDadosNotas()
        {
            var notas = NotasPeriodo().Where(nt => nt.DevolucaoNotaOrigem != true)
                .Select(nt => new { nt.CodNotas, nt.CodClientes, CodVendedores = nt.CodVendedor ?? 0 }).Distinct().ToList();

            dadosNotas = notas.GroupBy(x => x.CodVendedores).Select(g => new MV_Notas
            {
                CodVendedores = g.Key,
                QuantidadeNotas = g.Select(x => x.CodNotas).Distinct().Count(),
                QuantidadeClientes = g.Select(x => x.CodClientes).Distinct().Count()
            }).ToList();
        }

        /// <summary>
        /// Cash and bank expenses of the period (outflows less inflows on accounts of the expense
        /// types, not from a title's payment nor an invoice, as the income statement takes them),
        /// borne by the salespeople whose cost centre they are allocated to.
        /// </summary>
        private void GerarDespesasBancosCaixa()
        {
            DateTime inicio = filtros.DataInicial.Date;
            DateTime fim = filtros.DataFinal.Date.AddDays(1);
            dadosDespesasBancosCaixa = (from bc in db.TAB_FinanceiroBancosCaixa
                            join pc in db.TAB_ContabilidadePlanoContas on bc.CodPlanoContas equals pc.Cod
                            join cc in db.TAB_FinanceiroBancosCaixaCentrosCusto on bc.Cod equals cc.CodFinanceiroBancosCaixa
                            join fun in db.TAB_Funcionarios on cc.CodCentrosCusto equals fun.CodCentrosCusto
                            where tiposDespesa.Contains(pc.TipoDespesa) && bc.Data >= inicio && bc.Data < fim
                               && filtros.CodEmpresas.Contains(bc.CodEmpresas)
                               && (bc.CodFinanceiroTitulosPagamentos ?? 0) == 0 && (bc.CodNotas ?? 0) == 0
                            group new { cc.Valor, bc.Tipo } by fun.Cod into g
                            select new MV_Despesas
                            {
                                CodFuncionarios = g.Key,
                                Despesas = g.Sum(x => x.Tipo == true ? -(x.Valor ?? 0) : (x.Valor ?? 0))
                            }).ToList();
        }

        /// <summary>
        /// The employees with the manager their record names.
        /// </summary>
        private void GerarDadosFuncionarios()
        {
            dadosFuncionarios = (from fun in db.TAB_Funcionarios
                                 join ger in db.TAB_Funcionarios on fun.CodFuncionarios equals (int?)ger.Cod into gerentes
                                 from ger in gerentes.DefaultIfEmpty()
                                 select new MV_Funcionarios
                                 {
                                     Cod = fun.Cod,
                                     Descricao = fun.Descricao,
                                     CodGerente = fun.CodFuncionarios ?? 0,
                                     Gerente = ger.Descricao
                                 }).ToList();
        }

        /// <summary>
        /// One line per salesperson that has sales, receivables, expenses or a client portfolio
        /// and may be shown, by name; what has no salesperson is the line "SEM VENDEDOR" (code 0).
        /// </summary>
        private void GerarDadosTotalizadores()
        {
            var codigos = dadosVNotas.Select(x => x.CodVendedores)
                .Concat(dadosTitulos.Select(x => x.CodVendedores))
                .Concat(dadosDespesasBancosCaixa.Select(x => x.CodFuncionarios))
                .Concat(dadosDespesasTitulos.Select(x => x.CodFuncionarios))
                .Concat(dadosClientes.Select(x => x.CodVendedores ?? 0))
                .Distinct()
                .Where(VendedorPermitido)
                .ToList();

            consultaVendedores = codigos.Select(cod =>
            {
                var funcionario = dadosFuncionarios.FirstOrDefault(x => x.Cod == cod);
                var vendas = dadosVNotas.FirstOrDefault(x => x.CodVendedores == cod);
                var notas = dadosNotas.FirstOrDefault(x => x.CodVendedores == cod);
                var titulos = dadosTitulos.FirstOrDefault(x => x.CodVendedores == cod);
                return new MV_ConsultaVendedores
                {
                    CodVendedores = cod,
                    Vendedor = cod == 0 ? "SEM VENDEDOR" : funcionario?.Descricao,
                    CodGerente = funcionario?.CodGerente ?? 0,
                    Gerente = funcionario?.Gerente,
                    ValorVendas = vendas?.Valor ?? 0,
                    ValorDevolucoes = vendas?.ValorDevolucao ?? 0,
                    Custo = (vendas?.Custo ?? 0) - (vendas?.CustoDevolucao ?? 0),
                    PrazoMedio = dadosPrazoMedio.Where(x => x.CodVendedores == cod).Select(x => x.PrazoMedio).FirstOrDefault(),
                    QuantidadeNotas = notas?.QuantidadeNotas ?? 0,
                    ClientesAtendidos = notas?.QuantidadeClientes ?? 0,
                    ClientesCarteira = dadosClientes.Where(x => (x.CodVendedores ?? 0) == cod).Select(x => x.Cod).Distinct().Count(),
                    TitulosAberto = titulos?.ValorAberto ?? 0,
                    TitulosVencidos = titulos?.ValorVencido ?? 0,
                    DespesasBancosCaixa = dadosDespesasBancosCaixa.Where(x => x.CodFuncionarios == cod).Sum(x => x.Despesas),
                    DespesasTitulos = dadosDespesasTitulos.Where(x => x.CodFuncionarios == cod).Sum(x => x.Despesas)
                };
            }).OrderBy(x => x.CodVendedores == 0).ThenBy(x => x.Vendedor).ToList();
        }

        #endregion Dados
    }
}
