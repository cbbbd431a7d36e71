/*
 * Builds the data for a sales chart. It checks that both dates are given, runs the sales SQL
 * produced by Vendas.RetornaSQLVenda and gets the list of periods from Vendas.MontaPeriodos. Each
 * period then gets exactly one MV_DadosPainel entry, labelled by Vendas.RetornaPeriodo, whose
 * Total is the sum of the net values of the query rows in that period. The panel total is the sum
 * of all entries.
 */
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Grafico.ModelView;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Grafico
{
    public class Grafico
    {
        /// <summary>
        /// Shared with the Vendas helper built in CarregaDados, so the raw query and the helper
        /// both work through this one context.
        /// </summary>
        DataBaseEntities _db = null;

        /// <summary>
        /// Uses the context passed in when there is one, otherwise creates its own.
        /// </summary>
        public Grafico(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public MV_PainelVendas CarregaDados(MV_FiltrosConsultas filtros)
        {
            string SQL = string.Empty;

            List<int> periodos = new List<int>();
            List<MV_ConsultaDados> ConsultaDados = new List<MV_ConsultaDados>();

            MV_PainelVendas painel = new MV_PainelVendas();
            ERP.Dominio.Relatorios.Gerencial.Vendas.Vendas vendasFunc = new ERP.Dominio.Relatorios.Gerencial.Vendas.Vendas(_db);

            decimal valor = 0;
            int mes = 0, ano = 0;

            if (string.IsNullOrEmpty(filtros.DataInicial) || string.IsNullOrEmpty(filtros.DataFinal))
                throw new RegraDeNegocioException("Período não informado.").asError();

            SQL = vendasFunc.RetornaSQLVenda(filtros);

            // All matching rows are loaded once, and the loop below filters them in memory for
            // each period instead of querying again.
            var dadosVenda = _db.Database.SqlQuery<MV_ConsultaDados>(SQL).ToList();

            periodos = vendasFunc.MontaPeriodos(new MV_FiltrosPeriodo()
            {
                Agrupamento = filtros.Agrupamento,
                DataInicial = Evvavex.Util.ConversorHelper.Date(filtros.DataInicial),
                DataFinal = Evvavex.Util.ConversorHelper.Date(filtros.DataFinal),
                AnoComparacao = filtros.AnoComparacao
            });

            for (int y = 0; y <= periodos.Count - 1; y++)
            {
                valor = 0;

                switch (filtros.Agrupamento)
                {
                    case ERP.Dominio.Relatorios.Gerencial.Vendas.Enumerados.Agrupamento.Anual:
                        ConsultaDados = dadosVenda.Where(x => x.Ano == periodos[y]).ToList();
                        break;
                    case ERP.Dominio.Relatorios.Gerencial.Vendas.Enumerados.Agrupamento.Mensal:
                    case ERP.Dominio.Relatorios.Gerencial.Vendas.Enumerados.Agrupamento.ComparativoMensal:
                        // Monthly periods are integers in year-then-month form: the first four
                        // digits are the year and the rest are the month, so 202403 yields the
                        // year text 2024 and the month text 03.
                        ano = Evvavex.Util.ConversorHelper.Int(periodos[y].ToString().Substring(0, 4));
                        mes = Evvavex.Util.ConversorHelper.Int(periodos[y].ToString().Remove(0, 4));

                        ConsultaDados = dadosVenda.Where(x => x.Mes == mes && x.Ano == ano).ToList();

                        break;
                }

                // A period with no rows still gets an entry, with Total 0, so the chart keeps one
                // point per period.
                if (ConsultaDados.Count > 0)
                    valor = ConsultaDados.Sum(x => x.ValorLiquido);

                painel.DadosPainel.Add(new MV_DadosPainel()
                {
                    Descricao = vendasFunc.RetornaPeriodo(filtros.Agrupamento, periodos[y]),
                    Total = valor
                });
            }

            painel.FaturamentoTotal = painel.DadosPainel.Sum(x => x.Total);

            return painel;
        }
    }
}
