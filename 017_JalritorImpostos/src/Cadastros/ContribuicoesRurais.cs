namespace Jalritor.Impostos.Cadastros
{
    /// <summary>
    /// Sale-level rural contribution amounts.
    /// </summary>
    public class ContribuicoesRurais
    {
        /// <summary>
        /// Fundo Estadual de Transporte e Habitação
        /// </summary>
        public decimal ValorFETHAB { get; set; }

        public decimal ValorIMAFIR { get; set; }

        /// <summary>
        /// Taxa de Custeio do Agro
        /// </summary>
        public decimal ValorIAGRO { get; set; }
        
        /// <summary>
        /// Taxa de Custeio da Infraestrutura para o Desenvolvimento Econômico e Social do Mato Grosso do Sul
        /// </summary>
        public decimal ValorFUNDEINFRA { get; set; }

        public decimal ValorFUNDERSUL { get; set; }

        public decimal ValorFUNDEMS { get; set; }
        

        /// <summary>
        /// Contribuição ao Desenvolvimento da Ovinocultura
        /// </summary>
        public decimal ValorCDO { get; set; }

        /// <summary>
        /// Only IMAFIR, FETHAB, IAGRO and FUNDEINFRA are summed. FUNDERSUL, FUNDEMS and CDO are
        /// left out, so adding a new fee here changes every total that uses this sum.
        /// </summary>
        public decimal SomaTaxas() => ValorIMAFIR + ValorFETHAB + ValorIAGRO + ValorFUNDEINFRA;
    }
}
