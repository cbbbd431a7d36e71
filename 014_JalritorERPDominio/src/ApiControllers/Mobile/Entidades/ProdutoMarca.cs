/*
 * Plain code and description pair with no behaviour.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class ProdutoMarca
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
    }
}
