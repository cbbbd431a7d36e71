namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Notas
    {
        /// <summary>Direction of the note: false (0) entry, true (1) exit.</summary>
        public bool? Tipo { get; set; }
    }
}
