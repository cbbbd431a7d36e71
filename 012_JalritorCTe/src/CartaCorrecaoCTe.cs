/*
 * Sends a CT-e correction letter by handing the letter entity and certificate to a new 4.00
 * implementation instance, returning nothing.
 */
using Jalritor.CT_e.CartaCorrecaoCTe_4_00;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.CT_e
{
    public class CartaCorrecaoCTe
    {
        public void EnviarCartaCorrecao(Entidade.CteCorrectionLetter cteCC, X509Certificate2 certificado)
        {
            new CartaCorrecaoCTe_4_00.CartaCorrecaoCTe_4_00().EnviarCartaCorrecao(cteCC, certificado);
        }
    }
}
