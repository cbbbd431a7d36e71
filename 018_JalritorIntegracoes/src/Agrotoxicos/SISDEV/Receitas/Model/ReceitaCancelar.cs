/*
 * Body of the cancellation PUT, carrying the prescription number, the ART number and the reason.
 */
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Agrotoxicos.SISDEV.Receitas.Model
{
    class ReceitaCancelar
    {
        public string nrArt { get; set; }
        public string nrReceita { get; set; }
        public string motivoCancelamento { get; set; }
    }
}
