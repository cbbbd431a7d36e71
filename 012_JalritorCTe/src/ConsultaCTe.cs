/*
 * Queries a CT-e's status by passing the document and certificate to a new 4.00 implementation and
 * returning the CT-e it yields.
 */
using Jalritor.CT_e.ConsultaCTe_4_00;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.CT_e
{
    public class ConsultaCTe
    {
        public Entidade.CTe ConsultaSituacaoCTe(Entidade.CTe cte, X509Certificate2 certificado)
        {
            return new ConsultaCTe_4_00.ConsultaCTe_4_00().ConsultaSituacaoCTe(cte, certificado);
        }
    }
}
