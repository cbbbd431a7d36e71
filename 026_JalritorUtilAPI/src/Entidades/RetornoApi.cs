/*
 * A result envelope holding a code, error text, an arbitrary object and a list of results, each
 * wrapping a Status with its own code. The constructors create the list and each Status, so both
 * start non-null.
 */
using System.Collections.Generic;

namespace Jalritor.Util.API.Entidades
{
    public class RetornoApi
    {
        public RetornoApi()
        {
            Resultado = new List<Resultado>();
        }

        public int Codigo { get; set; }

        public string Erro { get; set; }

        public object Objeto { get; set; }

        public System.Collections.Generic.List<Resultado> Resultado { get; set; }
    }

    public class Resultado
    {
        public Resultado()
        {
            Status = new Status();
        }

        public Status Status { get; set; }
    }

    public class Status
    {
        public int Codigo { get; set; }
    }
}
