/*
 * Records one payment's date and amount, both as strings.
 */
namespace Jalritor.Integracoes.Bancos.Unicred.Model
{
    public class Pagamentos
    {
        public string data { get; set; }
        public string valor { get; set; }
    }
}
