/*
 * One error entry, whose message holds a code the helper translates.
 */
namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model
{
    public class Errors
    {
        public string message { get; set; }
    }
}
