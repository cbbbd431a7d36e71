using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    /// <summary>
    /// A variation grid, such as Color or Size.
    /// </summary>
    public class Grade
    {   
        public Grade()
        {
            // The list starts empty, so callers can add to it without a null check.
            ListaGradeTipos = new List<GradeTipo>();
        }
        public int CodProdutosECommerceGrade { get; set; }             //Chave da tabela ECommerce
        public int CodProdutosGrade { get; set; }                      //Chave da tabela mãe
        public string DescricaoGrade { get; set; }                     //Descrição da Grade

        /// <summary>
        /// An integer reference on the platform.
        /// </summary>
        public int CodigoGradeIntegracao { get; set; }                 //Apenas uma referencia para enviar para loja
        public List<GradeTipo> ListaGradeTipos { get; set; }
        public string MensagemErro { get; set; }
    }
}
