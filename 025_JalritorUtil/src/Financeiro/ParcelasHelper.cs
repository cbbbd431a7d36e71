using Jalritor.Util.Financeiro.Entidades;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.Util.Financeiro
{
    /// <summary>
    /// Splits an amount into dated instalments.
    /// </summary>
    public static class ParcelasHelper
    {
        /// <summary>
        /// Retorma uma lista contendo data e valor das parcelas existes.
        /// </summary>
        /// <param name="DataInicial">Data inicial do primeiro vencimento</param>
        /// <param name="Valor">Valor que será dividido</param>
        /// <param name="NumeroParcelas">Número de parcelas</param>
        /// <param name="IntervaloDias">Dias de vencimento de cada parcela (ex.: 30/60/90)</param>
        /// <param name="IncrementaMesSe30Dias">Se o intervalo de dias for igual a 30, incrementa diretamente o mês da parcela</param>
        public static List<Parcela> GeraParcelas(System.DateTime DataInicial, decimal Valor, int NumeroParcelas, string IntervaloDias, bool IncrementaMesSe30Dias = true)
        {            
            List<Parcela> lstResult = new List<Parcela>();

            // A null IntervaloDias passes this check but fails at Length below.
            if (!string.IsNullOrEmpty(IntervaloDias))
                if (!ValidacoesHelper.ValidaIntervaloDias(IntervaloDias))
                    throw new System.Exception("Intervalo de dias esta no formato inválido. Formato correto ex.: 30/60/90");

            List<int> ListaItens = new List<int>();
            decimal          ValorParcela;
            decimal          DiferencaResto;
            int            DiasParcela;

            if (IntervaloDias.Length > 0)
            {
                ListaItens = IntervaloDias.Split(new[] { '/' }).Select(int.Parse).ToList();
                // The interval list sets the instalment count and overrides the given count.
                NumeroParcelas = ListaItens.Count;

                int ultimo = 0;
                for (int i = 0; i < ListaItens.Count; i++)
                {
                    if (i == 0)
                    {
                        ultimo = ListaItens[i];
                    }
                    else
                    {
                        // Equal values are allowed; only decreasing ones are refused.
                        if (ListaItens[i] < ultimo) throw new System.Exception("Intervalor de dias deve ser crescente! Ex.: 30/60/90");

                        ultimo = ListaItens[i];
                    }
                }
            }
            else if (NumeroParcelas == 0)
            {
                // Zero instalments with no intervals becomes one, to avoid dividing by zero.
                NumeroParcelas = 1;
            }

            ValorParcela = FormatHelper.ValorDecimalABNT(Valor / NumeroParcelas);
            // Rounding remainder goes to the first instalment. Example: 100 in 3 gives 33.34,
            // 33.33, 33.33.
            DiferencaResto = Valor - (ValorParcela * NumeroParcelas);

            DiasParcela = 0;

            for (int PrfNum = 1; PrfNum <= NumeroParcelas; PrfNum++)
            {
                {
                    if (ListaItens.Count >= PrfNum)
                    {
                        // Each step is the gap from the previous entry, so 30/60/90 gives steps of
                        // 30 days.
                        if (PrfNum == 1) DiasParcela = ListaItens[PrfNum - 1]; else DiasParcela = ListaItens[PrfNum - 1] - ListaItens[PrfNum - 2];
                    }
                }

                // A 30-day step moves one calendar month instead, keeping the same day of the
                // month.
                if (DiasParcela == 30 && IncrementaMesSe30Dias)
                    DataInicial = DataInicial.AddMonths(1);
                else
                    DataInicial = DataInicial.AddDays(DiasParcela);

                lstResult.Add(new Parcela() { Data = DataInicial, Valor = PrfNum == 1 ? ValorParcela + DiferencaResto : ValorParcela });
            }

            return lstResult;
        }

        /// <summary>
        /// Retorma uma lista contendo data e valor das parcelas existes.
        /// </summary>
        /// <param name="DataInicial">Data inicial do primeiro vencimento</param>
        /// <param name="Valor">Valor que será dividido</param>
        /// <param name="NumeroParcelas">Número de parcelas</param>
        /// <param name="DiasParcela">Número de dias entre as parcelas</param>
        /// <param name="IncrementaMesSe30Dias">Se o intervalo de dias for igual a 30, incrementa diretamente o mês da parcela</param>
        public static List<Parcela> GeraParcelas(System.DateTime DataInicial, decimal Valor, int NumeroParcelas, int DiasParcela, bool IncrementaMesSe30Dias = true)
        {
            // Builds cumulative offsets. Example: 3 instalments of 30 days gives "30/60/90".
            string IntervaloDias = string.Empty;

            for (int i = 1; i <= NumeroParcelas; i++)
            {
                if (!string.IsNullOrEmpty(IntervaloDias))
                    IntervaloDias += "/";

                IntervaloDias += (DiasParcela * i).ToString();
            }

            return GeraParcelas(DataInicial, Valor, NumeroParcelas, IntervaloDias, IncrementaMesSe30Dias);
        }
    }
}
