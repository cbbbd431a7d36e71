/*
 * User listed by Mercos; ultima_alteracao drives paging in MercosHelper.Get.
 */
namespace Jalritor.Integracoes.ECommerces.Mercos.Model
{
    internal class UsuarioResponse
    {
        public int id { get; set; }
        public string nome { get; set; }
        public string ultima_alteracao { get; set; }
        public bool excluido { get; set; }
    }
}
