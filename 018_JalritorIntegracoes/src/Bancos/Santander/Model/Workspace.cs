/*
 * Workspace request and response body; type is fixed to BILLING, and the constructor starts with
 * an empty covenant list.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Santander.Model
{
    class Workspace
    {
        public Workspace()
        {
            this.covenants = new List<Covenants>();
        }

        public string id { get; set; }
        public string type { get; private set; } = "BILLING";
        public List<Covenants> covenants { get; set; }
    }

    class Covenants
    {
        public string code { get; set; }
    }
}
