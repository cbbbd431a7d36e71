/*
 * Input to EnviarVenda: the session number and sale XML are passed unchanged to the native call.
 */
namespace Jalritor.SAT.Entidades
{
    public class DadosVenda
    {
        public string Xml { get; set; }
        public int NumeroSessao { get; set; }
    }
}
