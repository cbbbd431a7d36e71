namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graficos.Entidades
{
    /// <summary>
    /// A further series of a chart point: its label, value and style.
    /// </summary>
    public class DadosValor
    {
        public DadosValor(string descricao, decimal valor, string estilo)
        {
            Descricao = descricao;
            Valor = valor;
            Estilo = estilo;
        }

        public string Descricao { get; set; }
        public decimal Valor { get; set; }
        public string Estilo { get; set; }
    }
}
