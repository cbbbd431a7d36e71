/*
 * Abstract contract for each bank integration: validate the configuration, fetch the statement and
 * convert raw JSON into rows, holding an optional client certificate.
 */
using System.Collections.Generic;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.Integracoes.ConciliacaoBancaria.Entidades
{
    public abstract class ConciliacaoBancariaBase
    {
        public readonly X509Certificate2 _certificado;
        public abstract void ValidarEnvio();
        public abstract List<ConciliacaoBancariaDadosRetorno> BuscarExtrato();
        protected abstract List<ConciliacaoBancariaDadosRetorno> ConverterJsonExtrato(string json);
        /// <summary>
        /// A call with no arguments binds to this constructor rather than the optional-parameter
        /// one, leaving _certificado null.
        /// </summary>
        public ConciliacaoBancariaBase()
        {

        }

        public ConciliacaoBancariaBase(X509Certificate2 certificado = null)
        {
            _certificado = certificado;
        }
    }
}
