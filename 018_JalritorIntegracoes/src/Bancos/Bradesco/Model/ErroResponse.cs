/*
 * An error body with a message and name/value detail pairs; details stays null if absent.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Bradesco.Model
{
   public class ErroResponse
    {
        public string message { get; set; }
        public List<Erro> details { get; set; }
    }
    public class Erro
    {
        public string name { get; set; }
        public string value { get; set; }
    }
}
