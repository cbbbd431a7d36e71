namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades
{
    /// <summary>
    /// A menu entry (TAB_Menu) as it is handed to Menu.GravarMenu; Edit tells an update of the row
    /// with this Cod from a new one.
    /// </summary>
    public class MV_Menu
    {
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public int CodMenuSelecionar { get; set; }
        public string Descricao { get; set; }
        public string PaginaChamar { get; set; }
        public bool Ativo { get; set; }
        public bool Visivel { get; set; }
        public int Ordem { get; set; }
        public string ToolTipTop { get; set; }
        public string Icone { get; set; }
        public string Imagem { get; set; }
        public bool Mosaico { get; set; }
        public int CodMenuTipo { get; set; }
        public int? CodMenuSubTipo { get; set; }
    }
}
