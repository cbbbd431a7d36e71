/*
 * Holds the accountant's record. Quadro defaults to two spaces, leaving those columns blank.
 */
namespace Jalritor.DIME.Entidade
{
    public class DadosContabilista
    {
        public string Registro { get; set; } = "20";
        public string Quadro { get; set; } = "  ";
        public string CPF { get; set; }
        public string Nome { get; set; }
        public string DataHora { get; set; }
    }
}
