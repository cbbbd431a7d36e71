using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.ImportacaoExportacao.Entidades
{
    /// <summary>
    /// A fixed choice of an exported custom filter.
    /// </summary>
    public class MV_FiltrosParametrosItens
    {
        public Int32? CodFiltrosParametrosPersonalizados { get; set; }
        public String Valor { get; set; }
        public String Descricao { get; set; }
    }
}
