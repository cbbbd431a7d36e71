/*
 * Holds a numeric code, an error text and a result object.
 */
namespace Jalritor.Util.API.Entidades
{
    public class RetornoApi
    {
        public int Codigo { get; set; }
        public string Erro { get; set; }
        public object Objeto { get; set; }
    }
}
