namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades
{
    /// <summary>
    /// The value the user gave on screen to one custom filter or parameter
    /// (TAB_FiltrosParametrosPersonalizados), with its description for the report's header.
    /// </summary>
    public class MV_FiltrosParametrosPersonalizados
    {
        public int CodFiltrosParametrosPersonalizados { get; set; }
        public string Nome { get; set; }
        public string Valor { get; set; }
        public string ValorDescricao { get; set; }
        public string ValorCampoAuxiliar { get; set; }
        public string ValorDescricaoCampoAuxiliar { get; set; }
    }
}
