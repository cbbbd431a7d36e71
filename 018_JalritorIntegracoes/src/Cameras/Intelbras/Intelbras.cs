/*
 * Fetches one snapshot image from an Intelbras camera over HTTP with digest authentication,
 * turning any failure into a RegraDeNegocioException.
 */
using Jalritor.Integracoes.Cameras.Entidades;
using Jalritor.Util.API;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Net;

namespace Jalritor.Integracoes.Cameras.Intelbras
{
    public sealed class Intelbras
    {
        private readonly Configuracao _configuracao;
        public Intelbras(Configuracao configuracao)
        {
            _configuracao = configuracao;
        }
        public byte[] CapturarImagem()
        {
            try
            {
                // The snapshot path is relative to Endereco. Usuario and Senha go through digest
                // authentication, and the body is returned as raw bytes.
                return new Comunicacao(_configuracao.Endereco, "cgi-bin/snapshot.cgi", "")
                    .asAuthenticationHeaderDigest(_configuracao.Usuario, _configuracao.Senha).GetByteArrayAsync();
            }
            catch (RequestException ex)
            {
                // All three catch blocks act alike: the message is kept and the original exception
                // becomes the inner one.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
            catch (WebException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
