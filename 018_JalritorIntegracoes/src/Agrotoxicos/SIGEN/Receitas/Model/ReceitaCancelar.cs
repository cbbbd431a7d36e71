/*
 * Request body for cancellation, built by MontaJsonCancelamento with only the prescription number.
 */
using Jalritor.Integracoes.Agrotoxicos.Entidades;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Receitas.Model
{
    class ReceitaCancelar
    {
        /// <summary>
        /// Número do receituário
        /// </summary>
        public string nrReceituario { get; set; }
    }
}
