/*
 * Passes CT-e OS transmission to a new EnvioCTeOS_4_00 instance on each call and returns the
 * Entidade.CTe it produces.
 */
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.CT_e
{
    public class EnvioCTeOS
    {
        public Entidade.CTe TransmitirCTeOS(Entidade.CTe cte, X509Certificate2 certificado)
        {
            var objCTe = new EnvioCTeOS_4_00.EnvioCTeOS_4_00();
            return objCTe.TransmitirCTeOS(cte, certificado);
        }
    }
}
