/*
 * Holds one e-commerce test user: its key, the owning e-commerce code, user name and password.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.UsuariosTeste.Entidades
{
    public class MV_UsuariosTeste
    {
        public int Cod { get; set; }

        public int CodECommerce { get; set; }

        public string Usuario { get; set; }

        public string Senha { get; set; }

        public MV_UsuariosTeste()
        {
        }
    }
}
