/*
 * Public transmit entry point: it builds the service factory from the invoice and certificate,
 * then calls its transmit.
 */
using System;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e
{
    public class EnvioNFSe
    {
        public void Transmitir(CAD_NFSe nfse, X509Certificate2 certificado)
        {
            try
            {
                var serviceNFSe = new ServicosNFSeFactory(nfse, certificado);
                serviceNFSe.Transmitir();
            }
            catch (Exception ex)
            {
                // The new message puts one level of inner message first. Inner "X" and outer "Y"
                // give "X", a newline, then "Y"; with no inner exception the result is just "Y".
                var message = string.Empty;
                if (ex.InnerException != null)
                    message = ex.InnerException.Message;
                if (!string.IsNullOrEmpty(message))
                    message += Environment.NewLine;
                message += ex.Message;
                throw new NFSeCustomException(message);
            }
        }
    }
}
