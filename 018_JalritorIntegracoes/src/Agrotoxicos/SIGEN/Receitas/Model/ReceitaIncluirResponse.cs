using Jalritor.Integracoes.Agrotoxicos.Entidades;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Receitas.Model
{
    /// <summary>
    /// Only deserialized to check that registration returned a body.
    /// </summary>
    class ReceitaIncluirResponse
    {
        /// <summary>
        /// ID do receituário na base do SIGEN
        /// </summary>
        public int IdReceituario { get; set; }

        /// <summary>
        /// Número do receituário
        /// </summary>
        public string NrReceituario { get; set; }
    }
}
