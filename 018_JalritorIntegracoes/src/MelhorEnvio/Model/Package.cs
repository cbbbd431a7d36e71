/*
 * Package dimensions and weight, sent only when quoting a single package.
 */
namespace Jalritor.Integracoes.MelhorEnvio.Model
{
    class Package
    {
        public decimal height { get; set; }

        public decimal width { get; set; }

        public decimal length { get; set; }

        public decimal weight { get; set; }
    }
}
