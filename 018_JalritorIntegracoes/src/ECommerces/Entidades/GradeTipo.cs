namespace Jalritor.Integracoes.ECommerces.Entidades
{
    /// <summary>
    /// Classe que representa a Linha / Coluna da grade 
    /// Exemplo GRADE: Cor, TAMANHO 
    /// Exemplo GRADETIPO: Preto, Médio. Então o GRADETIPO seria PRETO MÉDIO
    /// </summary>
    public class GradeTipo
    {

        public int CodProdutosECommerceGradeTipo { get; set; }          //Chave da tabela ECommerce
        public int CodProdutosGradeTipo { get; set; }                   //Chave da tabela mãe
        public string DescricaoGradeTipo { get; set; }                  //Descrição da Linha/Coluna
        /// <summary>
        /// An integer reference on the platform.
        /// </summary>
        public int CodigoVariacaoIntegracao { get; set; }               //Apenas uma referencia para enviar para loja
        public string MensagemErro { get; set; }
    }
}
