// Members of TAB_TokenAPI that the Web API reads and writes (the token issue and check, the mobile
// sign-in), written from those users; the map leaves them to EF's conventions (a column of the
// same name).
using Jalritor.ERP.Dominio.ApiControllers;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_TokenAPI
    {
        /// <summary>
        /// The kind of API the token was issued for.
        /// </summary>
        public TipoAPI TipoAPI { get; set; }

        /// <summary>
        /// Key of the mobile device the token is bound to, and the device's model.
        /// </summary>
        public string Chave { get; set; }
        public string DispositivoVinculado { get; set; }
    }
}
