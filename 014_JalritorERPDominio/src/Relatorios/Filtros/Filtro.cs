using System;

namespace Jalritor.ERP.Dominio.Relatorios.Filtros
{
    /// <summary>
    /// One line of the filters a report prints in its "Filtro" subreport (Rec_Filtro.Filtro): what
    /// was filtered and the value chosen.
    /// </summary>
    [Serializable]
    public class Filtro
    {
        public Filtro(string descricao, string valor)
        {
            Descricao = descricao;
            Valor = valor;
        }

        /// <summary>
        /// A period: the dates as dd/MM/yyyy joined by " a "; a bound not given stays blank.
        /// </summary>
        public Filtro(string descricao, DateTime? dataInicial, DateTime? dataFinal)
            : this(descricao, string.Format("{0} a {1}", dataInicial?.ToString("dd/MM/yyyy"), dataFinal?.ToString("dd/MM/yyyy")))
        {
        }

        public string Descricao { get; set; }

        public string Valor { get; set; }
    }
}
