namespace Jalritor.Util.AppPortal
{
    /// <summary>
    /// The kinds of user the portal tells apart when it checks who signs in to an installation.
    /// </summary>
    public class ValidarUsuarioSuporte
    {
        public enum TipoDeUsuario
        {
            Usuario,
            Administrator,
            Suporte
        }
    }
}
