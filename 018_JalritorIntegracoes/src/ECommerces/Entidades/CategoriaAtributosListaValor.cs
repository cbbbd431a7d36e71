/*
 * A code and description pair, used by CategoriaAtributosRetorno for an attribute's allowed values
 * and allowed units.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class CategoriaAtributosListaValor
    {
        public string Cod { get; set; }
        public string Descricao { get; set; }
        public CategoriaAtributosListaValor()
        {

        }
    }
}
