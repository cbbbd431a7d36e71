using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades
{
    /// <summary>
    /// One point of an indicator's chart: the group it sums (code and label), the value, the
    /// target and the share of the target reached, plus any further series (Valor1, Valor2...).
    /// </summary>
    public class Dados
    {
        public Dados()
        {
            DadosValores = new List<DadosValor>();
        }

        public string CodAgrupamento { get; set; }
        public string Agrupamento { get; set; }
        public decimal Valor { get; set; }
        public decimal Meta { get; set; }
        public decimal Realizado { get; set; }
        public decimal ValorLimiar { get; set; }
        public string Informacao { get; set; }
        public string Estilo { get; set; }
        public DateTime DataEmissao { get; set; }
        public DateTime DataInicialSemana { get; set; }
        public List<DadosValor> DadosValores { get; set; }
    }
}
