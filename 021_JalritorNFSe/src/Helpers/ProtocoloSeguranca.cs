using System.Net;

namespace Jalritor.NFS_e.Helpers
{
    internal static class ProtocoloSeguranca
    {
        /// <summary>
        /// Define o protocolo de segurança baseado nos protocolos habilitados na máquina
        /// nota: se SSL3, TLS ou TLS11 estiverem habilitados, eles são removidos; caso não reste nenhum protocolo, o TLS12 é definido.
        /// </summary>
        /// <returns>Protocolo de segurança resultante</returns>
        internal static SecurityProtocolType DefineProtocoloSeguranca()
        {
            SecurityProtocolType _tipoProtocolo = ServicePointManager.SecurityProtocol;

            // True when any of Ssl3, Tls or Tls11 is enabled; otherwise the global setting is left
            // as it is.
            if (!(!_tipoProtocolo.HasFlag(SecurityProtocolType.Ssl3)
                && !_tipoProtocolo.HasFlag(SecurityProtocolType.Tls))
                || _tipoProtocolo.HasFlag(SecurityProtocolType.Tls11))
            {
                _tipoProtocolo &= ~(SecurityProtocolType.Ssl3 | SecurityProtocolType.Tls | SecurityProtocolType.Tls11);
                // SystemDefault is zero, so this holds when stripping the old protocols left no
                // flag at all.
                if (_tipoProtocolo == SecurityProtocolType.SystemDefault)
                {
                    _tipoProtocolo |= SecurityProtocolType.Tls12;
                }
                // This setting is process-wide and affects every later connection, not just
                // invoice calls.
                ServicePointManager.SecurityProtocol = _tipoProtocolo;
            }
            return _tipoProtocolo;
        }
    }
}
