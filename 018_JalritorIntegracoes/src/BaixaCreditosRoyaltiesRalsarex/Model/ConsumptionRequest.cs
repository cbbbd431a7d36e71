/*
 * JSON body of a debit: three document numbers, the quantity, fixed product fields and the user
 * name.
 */
namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Model
{
    public class ConsumptionRequest
    {
        public string partnerDocNumber { get; set; }
        public string matrixDocNumber { get; set; }
        public string growerDocNumber { get; set; }
        public int? qty { get; set; }
        public string technology { get; set; }
        public string company { get; set; }
        public string crop { get; set; }
        public string userName { get; set; }
    }
}
