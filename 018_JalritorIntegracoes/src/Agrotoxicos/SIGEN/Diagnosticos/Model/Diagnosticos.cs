/*
 * JSON envelope whose pragas list IntegrarDiagnosticos.Get hands to the mapping loop.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Diagnosticos.Model
{
    internal class Diagnosticos
    {
        public List<Praga> pragas { get; set; }
    }
}
