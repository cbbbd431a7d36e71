/*
 * Quote flags for receipt and own hand, plus declared insurance value.
 */
namespace Jalritor.Integracoes.MelhorEnvio.Model
{
    class Options
    {
        public bool receipt { get; set; }

        public bool own_hand { get; set; }

        public decimal insurance_value { get; set; }
    }
}
