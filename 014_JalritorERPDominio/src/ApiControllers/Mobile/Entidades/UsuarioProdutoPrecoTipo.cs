/*
 * Holds its own code plus a price-type code, a user-group code and a user code.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class UsuarioProdutoPrecoTipo
    {
        public int Cod { get; set; }

        public int CodProdutosPrecosTipo { get; set; }

        public int CodUsuariosGrupos { get; set; }

        public int CodUsuarios { get; set; }
    }
}
