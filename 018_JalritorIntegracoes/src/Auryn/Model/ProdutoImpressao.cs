/*
 * Internal print product shape; with no constructor, imagens is null until set, unlike the
 * Entidades version that starts with an empty list.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Auryn.Model
{
    class ProdutoImpressao
    {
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
