/*
 * Names one data source and holds its rows in a DataTable.
 */
using System.Data;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades
{
    public class MV_RelatorioDataSources
    {
        public string NomeDataSource { get; set; }
        public DataTable Dados { get; set; }
    }
}
