/*
 * Three string fields: nuTituloGerado, cdBarras and linhaDigitavel, held as text.
 */
namespace Jalritor.Integracoes.Bancos.Bradesco.Model
{
   public class BoletoResponse
    {
        public string nuTituloGerado { get; set; }
        public string cdBarras { get; set; }
        public string linhaDigitavel { get; set; }
    }
}
