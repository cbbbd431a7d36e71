namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades
{
    /// <summary>
    /// A registered city as the importer looks it up, by IBGE code or by name.
    /// </summary>
    public class MV_CadastroCidadesImportador
    {
        public int Cod { get; set; }
        public int CodIBGE { get; set; }
        public string Descricao { get; set; }
        public string Estado { get; set; }
    }
}
