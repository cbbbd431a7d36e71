using Jalritor.CT_e.ConsultaStatusServico_4_00;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.CT_e
{
    public class ConsultaStatusServico
    {
        /// <summary>
        /// Checks service status through a new 4.00 implementation; the status code and reason
        /// reach the caller only through the two out parameters.
        /// </summary>
        public void Consultar(Entidade.CTe cte, X509Certificate2 certificado, out int codStatus, out string motivo)
        {
            new ConsultaStatusServico_4_00.ConsultaStatusServico_4_00().Consultar(cte, certificado, out codStatus, out motivo);
        }
    }
}
