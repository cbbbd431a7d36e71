/*
 * Request body for the quote call. from, to and options exist from construction, while package or
 * products is filled only by the matching mode.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.MelhorEnvio.Model
{
    class ShipmentCalculate
    {
        public ShipmentCalculate()
        {
            this.from = new From();
            this.to = new To();
            this.options = new Options();
        }

        public From from { get; set; }

        public To to { get; set; }

        public Options options { get; set; }

        public Package package { get; set; }

        public List<Product> products { get; set; }
    }
}
