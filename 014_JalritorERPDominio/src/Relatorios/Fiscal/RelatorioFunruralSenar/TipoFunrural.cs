using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFunruralSenar
{
    /// <summary>
    /// Enumerador de tipo de Funrural judicial ou Normal
    /// </summary>
    public enum TipoFunrural
    {
        [Description("Normal")]
        Normal = 0,
        [Description("Judicial")]
        Judicial = 1,
        [Description("Todos")]
        Todos = 2
    }

}
