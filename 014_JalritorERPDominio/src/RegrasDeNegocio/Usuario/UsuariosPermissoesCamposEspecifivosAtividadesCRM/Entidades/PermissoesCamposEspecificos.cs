/*
 * Extends the field permission with the user, user-group and activity-group keys copied onto each
 * saved row.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.UsuariosPermissoesCamposEspecifivosAtividadesCRM.Entidades
{
    public class PermissoesCamposEspecificos : MV_PermissoesCamposEspecificos
    {
        public int? CodUsuarios { get; set; }
        public int? CodUsuariosGrupos { get; set; }
        public int CodAtividadesGrupos { get; set; }
    }
}
