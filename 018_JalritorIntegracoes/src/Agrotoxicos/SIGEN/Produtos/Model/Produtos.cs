/*
 * Deserialization target of the SIGEN product search: a wrapper list whose Agrotoxico items
 * IntegrarProduto maps to Produto.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Produtos.Model
{
    class Produtos
    {
        public List<Agrotoxico> agrotoxicos { get; set; }
    }

    class Agrotoxico
    {
        public int idAgrotoxico { get; set; }
        public string nrRegistroMapa { get; set; }
        public string nmMarcaComercial { get; set; }
        public string csSituacao { get; set; }
    }
}
