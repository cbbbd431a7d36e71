namespace Jalritor.Integracoes.Bancos.Unicred.Model
{
    internal class Desconto
    {
        /// <summary>
        /// CÓDIGO   DESCRIÇÃO
        /// 0    Sem desconto
        /// 1    Valor fixo até a data informada
        /// 2    Percentual até a data informada
        /// 3    Antecipação por dia corrido(por valor dia/ desconto concedido)
        /// 4    Antecipação por dia útil(por valor dia/ desconto concedido)
        /// </summary>
        public int indicador { get; set; }
        /// <summary>
        /// Last day the discount applies, used with codes 1 and 2.
        /// </summary>
        public string dataLimite { get; set; }
        public double valor { get; set; }
    }
}
