namespace Jalritor.Integracoes.Bancos.Unicred.Model
{
    /// <summary>
    /// Fine rule for a late slip; codigo follows the list below.
    /// </summary>
    internal class Multa
    {
        /// <summary>
        /// CÓDIGO   DESCRIÇÃO
        /// 0   Isento
        /// 1  Sim(Código padrão para o Unicred do Brasil) Preencher em 1 quando o valor for maior que 0
        /// 2  Percentual
        /// </summary>
        public string codigo { get; set; }
        public string dataInicio { get; set; }
        /// <summary>
        /// Fine amount or percentage, depending on codigo.
        /// </summary>
        public double valor { get; set; }
    }
}
