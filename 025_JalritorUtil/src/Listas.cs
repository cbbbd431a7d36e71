using System.Collections.Generic;

namespace Jalritor.Util
{
    /// <summary>
    /// Fixed lists of codes the tax rules look up.
    /// </summary>
    public static class Listas
    {
        /// <summary>
        /// ANP codes of the products for which DIFAL is calculated. The tax engine looks up a
        /// product without an ANP code as "", so "" stands for every product that is not a fuel.
        /// No fuel code is named for DIFAL anywhere in the system, so none is listed.
        /// </summary>
        public static readonly List<string> CodigoANPGerarDifal = new List<string> { "" };
    }
}
