namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_UsuariosPermissoes
    {
        /// <summary>The user may see costs and margins.</summary>
        public bool? MostraCusto { get; set; }
    }
}
