namespace Jalritor.Impostos.Cadastros
{
    /// <summary>
    /// One FCP rate, matched to items by NCM.
    /// </summary>
    public class ConfiguracaoFCP
    {
        public string NCM { get; set; }
        /// <summary>
        /// Aliquota do ICMS para UF destino (EC87)
        /// </summary>
        public decimal Aliquota { get; set; }
        /// <summary>
        /// Finalidade Tributação FCP
        /// </summary>
        public FinalidadeTributacaoFCP FinalidadeTributacao { get; set; }
    }
}
