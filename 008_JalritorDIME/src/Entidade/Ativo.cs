/*
 * Holds one asset line, written as Registro, Quadro, a three-digit Item and a padded Valor.
 */
namespace Jalritor.DIME.Entidade
{
    public class Ativo
    {
        public string Registro { get; set; } = "81";
        public string Quadro { get; set; } = "81";
        public int Item { get; set; }
        public decimal Valor { get; set; }
    }
}
