namespace Jalritor.Integracoes.PlugSign.Pasta.Entidades
{
    /// <summary>
    /// System-side folder, made of the service's id and name.
    /// </summary>
    public class Pasta
    {
        /// <summary>
        /// ID da Pasta no Sistema.
        /// </summary>
        public int IdPasta { get; set; }
        /// <summary>
        /// Descrição da Pasta
        /// </summary>
        public string Descricao { get; set; }
    }
}
