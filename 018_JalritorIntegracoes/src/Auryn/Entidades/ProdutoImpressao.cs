/*
 * Print product with device, module, project id, string discounts and total, notes, and an imagens
 * list the constructor creates empty so lines can be added at once.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class ProdutoImpressao
    {
        public ProdutoImpressao()
        {
            imagens = new List<Imagens>();
        }
        public string tipo { get; set; }
        public string dispositivo { get; set; }
        public string modulo { get; set; }
        public string idProjeto { get; set; }
        public string descontos { get; set; }
        public string valorTotal { get; set; }
        public List<Imagens> imagens { get; set; }
        public string observacoes { get; set; }
    }
}
