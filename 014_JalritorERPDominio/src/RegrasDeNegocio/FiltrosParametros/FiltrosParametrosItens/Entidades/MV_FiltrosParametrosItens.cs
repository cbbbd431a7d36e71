using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.FiltrosParametrosItens.Entidades
{
    /// <summary>
    /// One fixed choice of a custom filter (TAB_FiltrosParametrosPersonalizadosItens): the value the
    /// query receives and the text shown; CodGeradorRelatoriosFiltrosParametros is the filter it
    /// belongs to (none while the filter is being created).
    /// </summary>
    public class MV_FiltrosParametrosItens
    {
        public Int32 Cod { get; set; }
        public Int32? CodGeradorRelatoriosFiltrosParametros { get; set; }
        public String Valor { get; set; }
        public String Descricao { get; set; }
    }
}
