/*
 * Input to CancelarVenda: the session number, key and XML are forwarded to the native cancel call.
 */
namespace Jalritor.SAT.Entidades
{
    public class DadosCancelamento
    {
        public string Xml { get; set; }
        public string Chave { get; set; }

        public int NumeroSessao { get; set; }
    }
}
