namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades
{
    /// <summary>
    /// One box of a dashboard as the screen draws it: a graph (with its script) or a text.
    /// Tamanho is "columns x rows".
    /// </summary>
    public class Indicador
    {
        public int Cod { get; set; }
        public string Titulo { get; set; }
        public string Descricao { get; set; }
        public TipoIndicador TipoIndicador { get; set; }
        public string Script { get; set; }
        public string Tamanho { get; set; }
        public string Fonte { get; set; }
        public string CorBackground { get; set; }
        public string CorFonteTitulo { get; set; }
        public decimal? LimiarInferiorNumeroLinha { get; set; }
        public decimal? LimiarSuperiorNumeroLinha { get; set; }
        public string AliasLimiarLinha { get; set; }
        public string CorLimiarInferiorLinha { get; set; }
        public string CorLimiarLinha { get; set; }
        public string CorLimiarSuperiorLinha { get; set; }
        public string JSExecutar { get; set; }
    }
}
