/*
 * Public entry point that appends "/api" to the given base once, in the constructor, and creates a
 * new Peso reader on each RetornaPeso call.
 */
using Jalritor.Integracoes.SaturnoSmart.Metodos.Peso;

namespace Jalritor.Integracoes.SaturnoSmart
{
    public class SaturnoSmart
    {
        private string webService;

        public SaturnoSmart(string webService)
        {
            this.webService = webService + "/api";
        }

        public int RetornaPeso()
        {
            return new Peso(webService).RetornaPeso();
        }
    }
}
