namespace Jalritor.Integracoes.PlugSign.Solicitacoes.Entidades
{
    /// <summary>
    /// Position and size of a field on a document page. Units and the origin of the X and Y
    /// coordinates are not fixed by this class.
    /// </summary>
    public class Campo
    {

        /// <summary>
        /// Página
        /// </summary>
        public int Pagina { get; set; }

        /// <summary>
        /// Tipo do Campo
        /// </summary>
        public string Tipo { get; set; }

        /// <summary>
        /// Largura
        /// </summary>
        public int Largura { get; set; }

        /// <summary>
        /// Altura
        /// </summary>
        public int Altura { get; set; }

        /// <summary>
        /// Posição X
        /// </summary>
        public int PosicaoX { get; set; }

        /// <summary>
        /// Posição Y
        /// </summary>
        public int PosicaoY { get; set; }
    }
}
