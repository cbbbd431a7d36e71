/*
 * Passes CT-e transmission to a new EnvioCTe_4_0 instance on each call and returns the
 * Entidade.CTe it produces.
 */
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.CT_e
{
    public class EnvioCTe
    {
        public Entidade.CTe TransmitirCTe(Entidade.CTe cte, X509Certificate2 certificado)
        {
            var objCTe = new EnvioCTe_4_0.EnvioCTe_4_0();
            return objCTe.TransmitirCTe(cte, certificado);
        }
    }
}
