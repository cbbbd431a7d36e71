/*
 * Catalog entry pairing a string code with a description; it holds no logic.
 */
using Evvavex.Serialization;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class Catalogo
    {
        #region Atributos
        public string Cod { get; set; }
        public string Descricao { get; set; }
        #endregion
    }
}
