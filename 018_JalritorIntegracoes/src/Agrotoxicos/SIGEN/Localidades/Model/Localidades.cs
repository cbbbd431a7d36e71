/*
 * JSON envelope whose localidades list IntegrarLocalidades.Get returns.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Localidades.Model
{
    internal class Localidades
    {
        public List<Localidade> localidades { get; set; }
    }
}
