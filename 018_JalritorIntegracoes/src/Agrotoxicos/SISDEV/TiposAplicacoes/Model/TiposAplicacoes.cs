namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.TiposAplicacoes.Model
{
    /// <summary>
    /// Application type record of the service: its id (sent back as codTipoAplicacao in the
    /// prescriptions) and its description.
    /// </summary>
    class TiposAplicacoes
    {
        public int id { get; set; }
        public string descricao { get; set; }
    }
}
