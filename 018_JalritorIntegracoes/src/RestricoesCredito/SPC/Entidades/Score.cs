/*
 * Score result of a credit lookup: query date, status, exposure, class and returned score.
 */
using System;

namespace Jalritor.Integracoes.RestricoesCredito.SPC.Entidades
{
    public class Score
    {
        public DateTime DataConsulta { get; set; }   
        public bool StatusConsulta { get; set; }
        public string Exposicao { get; set; }
        public string Classe { get; set; }
        public int ScoreRetornado { get; set; }
    }
}
