/*
 * Declares an internal class with no members beyond an empty constructor.
 */
using Evvavex.Util;

namespace Jalritor.Integracoes.PlugSign
{
    class Enumerados
    {
        public Enumerados()
        {
        }
    }
}
