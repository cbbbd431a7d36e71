namespace Jalritor.Integracoes.Bancos.Unicred.Model
{
    /// <summary>
    /// Interest rule for a late slip; codigo follows the list below.
    /// </summary>
    internal class Juros
    {
        /// <summary>
        /// CÓDIGO   DESCRIÇÃO
        /// 0   Isento
        /// 5  Percentual ao mês (Código padrão para o Unicred do Brasil) Preencher em 5 quando o campo valor for menor igual a 0 
        /// 4  Por dia
        /// </summary>
        public string codigo { get; set; }
        /// <summary>
        /// Date from which interest is charged.
        /// </summary>
        public string dataInicio { get; set; }
        /// <summary>
        /// Percentual ao mês
        /// Por Dia
        /// </summary>
        public double valor { get; set; }
    }
}
