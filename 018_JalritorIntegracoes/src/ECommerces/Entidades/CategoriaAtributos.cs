/*
 * Holds one category attribute with a chosen value: ValorID and ValorNome for the value, Unidade
 * or a ValorUnidade pair when the value carries a unit, and PermiteVariacoes.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class CategoriaAtributos
    {
        public string Cod { get; set; }
        public string Descricao { get; set; }

        public string ValorID { get; set; }
        public string ValorNome { get; set; }
        public string Unidade { get; set; }
        public ValorUnidade ValorUnidade { get; set; }
        public bool PermiteVariacoes { get; set; }
        public CategoriaAtributos()
        {

        }
    }
}
