/*
 * Exposes CT-e cancellation by passing the document, justification and certificate to a new 4.00
 * implementation and returning its result.
 */
using Jalritor.CT_e.CancelamentoCTe_4_00;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.CT_e
{
    public class CancelamentoCTe
    {
        public Entidade.CTe SolicitarCancelamento(Entidade.CTe cte, string justificativa, X509Certificate2 certificado)
        {
            return new CancelamentoCTe_4_00.CancelamentoCTe_4_00().SolicitarCancelamento(cte, justificativa, certificado);
        }
    }
}
