/*
 * Reply to an inclusion, whose Codigo becomes the item's reported IDIntegracao.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Notas.Model
{
    internal class NotaIncluirResponse
    {
        public int Codigo { get; set; }
        public List<string> Msg { get; set; }
    }
}
