/*
 * Impurity kinds stored as a byte; NaoDefinido (0) has no Description attribute, unlike Impureza
 * and Ardido.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza
{
    public sealed class Enumerados
    {
        public enum TipoImpureza : byte
        {
            NaoDefinido = 0,
            [Description("Impureza")]
            Impureza = 1,
            [Description("Ardido")]
            Ardido = 2
        }
    }
}
