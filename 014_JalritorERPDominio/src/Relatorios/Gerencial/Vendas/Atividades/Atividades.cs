/*
 * Builds a sales panel with one row per group at the grid level set in the filters, giving a value
 * per period plus a total, share, margin and markup for each row. CarregaDados checks the date
 * filter, runs the SQL text produced by a Vendas helper against the shared DataBaseEntities
 * context, and keeps the rows in memory. Those rows are grouped into panel lines, then filtered
 * again for each line and each period from MontaPeriodos, so every figure comes from the one
 * query. The Vendas helper also fills the per-period values and builds the column headers from the
 * same period list.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Atividades.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Clientes;
using Agrupamento = Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Enumerados.Agrupamento;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Atividades
{
    public class Enumerados
    {

        /// <summary>
        /// Grid depth of the panel. filtros.NivelGrid is compared to these values to pick the row
        /// indentation and the base used for percentages.
        /// </summary>
        public enum NivelGrid
        {
            Atividades = 0,


            Clientes = 1,


            Produtos = 2
        }
    }

    public class Atividades
    {
        private DataBaseEntities _db = null;

        /// <summary>
        /// When no context is given, a new one is created. The same context is then handed to the
        /// Vendas helper in CarregaDados, so both read through one context.
        /// </summary>
        public Atividades(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        public MV_PainelVendas CarregaDados(MV_FiltrosConsultas filtros)
        {
            int Mes; //Armazena os meses a serem lidos na query
            int Ano; //Armazena o ano a ser lido na query
            string sqlD = string.Empty;
            List<int> Periodos = new List<int>();
            List<MV_ConsultaDados> RetornoDados = new List<MV_ConsultaDados>();
            MV_PainelVendas Retorno = new MV_PainelVendas();
            Vendas _vendas = new Vendas(_db);

            decimal Faturamento = 0;
            decimal Devolucao = 0;
            decimal CustoMedio = 0;
            decimal CustoMedioLiquido = 0;
            decimal CustoMedioDevolucao = 0;
            decimal TotalImpostos = 0;

            decimal ValorPeriodo = 0;
            decimal TotalPeriodo = 0;

            // Both dates are required. The check runs before any query, so a missing date never
            // reaches the database.
            if (string.IsNullOrEmpty(filtros.DataInicial) || string.IsNullOrEmpty(filtros.DataFinal)) throw new RegraDeNegocioException("Período não informado.").asError();

            sqlD = _vendas.RetornaSQLVenda(filtros);

            // All rows for the whole filter are loaded once. The loops below filter this list in
            // memory instead of querying once per line.
            List<MV_ConsultaDados> Iteracao = _db.Database.SqlQuery<MV_ConsultaDados>(sqlD).ToList<MV_ConsultaDados>();

            // One panel line is made for each distinct CodPai, Tipo and Descricao. Cod is taken
            // from the first row of each group and is the key used to match rows in the period
            // loop.
            Retorno.DadosPainel = Iteracao.GroupBy(cid => new { cid.CodPai, cid.Tipo, cid.Descricao })
                 .Select(g => new MV_DadosPainel() { Tipo = g.Key.Tipo, Descricao = g.Key.Descricao, CodPai = g.Key.CodPai, Cod = g.Select(x => x.Cod).FirstOrDefault() }).ToList<MV_DadosPainel>();
            Periodos = _vendas.MontaPeriodos(new MV_FiltrosPeriodo()
            {
                Agrupamento = filtros.Agrupamento,
                DataInicial = Evvavex.Util.ConversorHelper.Date(filtros.DataInicial),
                DataFinal = Evvavex.Util.ConversorHelper.Date(filtros.DataFinal),
                AnoComparacao = filtros.AnoComparacao
            });

            foreach (MV_DadosPainel item in Retorno.DadosPainel)
            {
                // The accumulators are reset for each line, so no totals carry over from the
                // previous one.
                TotalPeriodo = 0;
                ValorPeriodo = 0;
                Faturamento = 0;
                Devolucao = 0;
                CustoMedio = 0;
                CustoMedioDevolucao = 0;
                CustoMedioLiquido = 0;
                TotalImpostos = 0;

                //Ajustado para gerar a identação da tabela fixa (primeira coluna)
                switch ((Enumerados.NivelGrid)((decimal)filtros.NivelGrid).Int())
                {
                    case Enumerados.NivelGrid.Clientes:
                        item.Descricao = "&nbsp;&nbsp;" + item.Descricao;
                        break;
                    case Enumerados.NivelGrid.Produtos:
                        item.Descricao = "&nbsp;&nbsp;&nbsp;&nbsp;" + item.Descricao;
                        break;
                }

                // The index i is the period's position in Periodos and is passed to
                // PopulaValorPeriodo, so line values keep the same order as the list later given
                // to MontaCabecalhoGrid.
                for (int i = 0; i < Periodos.Count; i++)
                {
                    switch (filtros.Agrupamento)
                    {
                        case Agrupamento.Anual:
                            RetornoDados = Iteracao.Where(x => x.Cod == item.Cod
                                            && x.Ano == Periodos[i]
                             ).ToList<MV_ConsultaDados>();
                            break;
                        case Agrupamento.Mensal:
                        case Agrupamento.ComparativoMensal:
                            // Mensal periods are packed as the year followed by the month, so
                            // 202403 gives Ano 2024 and Mes 3. Anual periods are compared to Ano
                            // directly.
                            Ano = (Periodos[i]).ToString().Substring(0, 4).Int();
                            Mes = (Periodos[i]).ToString().Remove(0, 4).Int();
                            RetornoDados = Iteracao.Where(x => x.Cod == item.Cod
                                        && x.Mes == Mes
                                        && x.Ano == Ano
                                         ).ToList<MV_ConsultaDados>();
                            break;
                    }

                    // A period with no rows is skipped, which leaves that period's value unset and
                    // adds nothing to the totals.
                    if (RetornoDados.Count > 0)
                    {
                        ValorPeriodo = RetornoDados.Sum(x => x.ValorLiquido);
                        _vendas.PopulaValorPeriodo(item, i, ValorPeriodo);
                        
                        // TotalPeriodo uses the unrounded sum, while the figures below round each
                        // period's sum to two places before adding it.
                        TotalPeriodo += ValorPeriodo;
                        // Agrega linhas de relatorio
                        Faturamento += RetornoDados.Sum(x => x.ValorLiquido).Round(2);
                        Devolucao += RetornoDados.Sum(x => x.ValorDevolucao).Round(2);
                        CustoMedio += RetornoDados.Sum(x => x.TotalCustoMedio).Round(2);
                        CustoMedioLiquido += RetornoDados.Sum(x => x.TotalCustoMedioLiquido).Round(2);
                        CustoMedioDevolucao += RetornoDados.Sum(x => x.TotalCustoMedioDevolucao).Round(2);
                        TotalImpostos += RetornoDados.Sum(x => x.ValorTotalImpostos).Round(2);
                    }

                }

                //Popula agrupamentos e valor total de linhas do relatorio
                item.Total = TotalPeriodo;
                
                // Margin in percent after cost and taxes. For example, Faturamento 1000,
                // CustoMedioLiquido 600 and TotalImpostos 150 give 100 - 75 = 25. A zero or
                // negative Faturamento yields 0 instead of dividing.
                if (Faturamento > 0)
                    item.Margem = (100 - (((CustoMedioLiquido + TotalImpostos) / Faturamento) * 100)).Round(2);
                else
                    item.Margem = 0;
                // Markup over net cost. For example, Faturamento 1000, CustoMedio 700 and
                // CustoMedioDevolucao 100 give (1000 - 600) / 600 * 100 = 66.67. With zero net
                // cost the value is fixed at 100.
                if ((CustoMedio - CustoMedioDevolucao) != 0)
                    item.MRK = (((Faturamento - (CustoMedio - CustoMedioDevolucao)) / (CustoMedio - CustoMedioDevolucao)) * 100).Round(2);
                else
                    item.MRK = 100;
            }

            decimal _Total = 0;

            // At the top level each share is taken of the sum of all lines, so totals 300 and 700
            // give 30.0 and 70.0. At deeper levels the caller supplies the base in
            // filtros.Faturamento. When the base is not positive, Perc keeps its default.
            if (filtros.NivelGrid == (int)Enumerados.NivelGrid.Atividades)
            {
                _Total = Retorno.DadosPainel.Sum(x => x.Total);
                if (_Total > 0)
                {
                    foreach (MV_DadosPainel item in Retorno.DadosPainel)
                    {
                        item.Perc = (item.Total / _Total * 100).Round(1);
                    }
                }

                Retorno.FaturamentoTotal = _Total;
            }
            else
            {
                if (filtros.Faturamento > 0)
                {
                    foreach (MV_DadosPainel item in Retorno.DadosPainel)
                    {
                        item.Perc = (item.Total / filtros.Faturamento * 100).Round(1);
                    }
                }

                Retorno.FaturamentoTotal = filtros.Faturamento;
            }

            //Ordena a tabela por valor de venda
            if (Retorno.DadosPainel.Count > 0) Retorno.DadosPainel = Retorno.DadosPainel.OrderByDescending(x => x.Total).ToList();

            // The headers are built from the same Periodos list used for the values.
            Retorno.CabecalhoTextos = _vendas.MontaCabecalhoGrid(filtros.Agrupamento, Periodos);

            return Retorno;
        }

    }
}
