/*
 * Holds one tax-calculation line. The file sorts these by Ordem and writes Item and Valor.
 */
namespace Jalritor.DIME.Entidade
{
    public class CalculoImposto
    {
        public string Registro { get; set; } = "30";
        public string Quadro { get; set; } = "09";
        public int Item { get; set; }
        public decimal Valor { get; set; }

        public int Ordem { get; set; }
    }
}
