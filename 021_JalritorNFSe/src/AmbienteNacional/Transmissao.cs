/*
 * Sends XML documents to the national NFS-e API and reads its answers, using the endpoint address
 * and client certificate given to the constructor. Each call builds a Comunicacao on the
 * URLRecepcionarLoteRPS base address with its own path. XML bodies travel as gzip-compressed
 * Base64 strings inside JSON request objects, and the JSON reply is deserialized into a response
 * object. A communication or deserialization failure is rethrown as NFSeCustomException, with the
 * inner message, if any, on the first line and the outer message after it. The two static helpers
 * do the compression in each direction and are also used directly by callers such as CancelarNFSe.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;

using Jalritor.NFS_e.AmbienteNacional.Entidades;
using Evvavex.Serialization.Json;

namespace Jalritor.NFS_e.AmbienteNacional
{
    internal class Transmissao
    {
        /// <summary>
        /// Both fields are set once in the constructor and shared by every request made through
        /// this instance.
        /// </summary>
        X509Certificate2 _certificado;
        Entidade.SIS_ServicoNFSe _servicoNFSe;

        #region "Métodos"

        internal Transmissao(Entidade.SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
        }

        internal AmbienteNacional.Entidades.DPSResponse EnviarDPS(XmlDocument xmlDoc)
        {
            var requestDto = new AmbienteNacional.Entidades.DPSRequest();
            // InnerXml includes any XML declaration node in the document, so the compressed text
            // carries it too.
            requestDto.dpsXmlGZipB64 = CompressXmlToGZipBase64(xmlDoc.InnerXml);

            // Serializa os dados necessários para envio da NFS-e
            string json = JsonHelper.SerializeObject(requestDto);

            // ServicePointManager is process-wide, so this forces TLS 1.2 for later connections in
            // the whole application, not only this request.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
            try
            {
                Jalritor.Util.API.Comunicacao objComunicacao = new Jalritor.Util.API.Comunicacao(_servicoNFSe.URLRecepcionarLoteRPS, "/nfse", "");
                objComunicacao.asCertificado(_certificado);
                var strXmlRetorno = objComunicacao.PostJsonAsync(json, null);

                return JsonHelper.DeserializeObject<AmbienteNacional.Entidades.DPSResponse>(strXmlRetorno);
            }
            catch (Exception ex)
            {
                string erro = string.Empty;
                if (ex.InnerException != null)
                    erro = ex.InnerException.Message;
                if (!string.IsNullOrEmpty(erro))
                    erro += Environment.NewLine;
                erro += ex.Message;
                // For example, an inner "A" and an outer "B" give "A", then a line break, then
                // "B"; without an inner exception only "B" is kept.
                throw new NFSeCustomException(erro);
            }
        }

        internal Jalritor.NFS_e.AmbienteNacional.Entidades.EventoResponse EnviarEvento(XmlDocument xmlDoc, string chaveAcesso)
        {
            var requestDto = new Jalritor.NFS_e.AmbienteNacional.Entidades.EventoRequest();
            requestDto.pedidoRegistroEventoXmlGZipB64 = CompressXmlToGZipBase64(xmlDoc.InnerXml);
            
            string json = JsonHelper.SerializeObject(requestDto);

            try
            {
                // The event is posted under the invoice's own resource, for example
                // /nfse/{chave}/eventos.
                Jalritor.Util.API.Comunicacao objComunicacao = new Jalritor.Util.API.Comunicacao(_servicoNFSe.URLRecepcionarLoteRPS, "/nfse/" + chaveAcesso + "/eventos", "");
                objComunicacao.asCertificado(_certificado);

                var strJsonRetorno = objComunicacao.PostJsonAsync(json, null);

                return JsonHelper.DeserializeObject<Jalritor.NFS_e.AmbienteNacional.Entidades.EventoResponse>(strJsonRetorno);

            }
            catch (Exception ex)
            {
                string erro = string.Empty;
                if (ex.InnerException != null)
                    erro = ex.InnerException.Message;
                if (!string.IsNullOrEmpty(erro))
                    erro += Environment.NewLine;
                erro += ex.Message;
                throw new NFSeCustomException(erro);
            }
        }

        internal Jalritor.NFS_e.AmbienteNacional.Entidades.DPSResponse ConsultarNFSe(string chaveAcesso)
        {
            string strXmlRetorno = string.Empty;
            try
            {
                Jalritor.Util.API.Comunicacao objComunicacao = new Jalritor.Util.API.Comunicacao(_servicoNFSe.URLRecepcionarLoteRPS, "/nfse/" + chaveAcesso, "");
                objComunicacao.asCertificado(_certificado);
                // Unlike the other calls, this one sends no body and reads the invoice back with a
                // GET request on /nfse/{chave}.
                strXmlRetorno = objComunicacao.GetAsync();

                return JsonHelper.DeserializeObject<Jalritor.NFS_e.AmbienteNacional.Entidades.DPSResponse>(strXmlRetorno);
            }
            catch (Exception ex)
            {
                string erro = string.Empty;
                if (ex.InnerException != null)
                    erro = ex.InnerException.Message;
                if (!string.IsNullOrEmpty(erro))
                    erro += Environment.NewLine;
                erro += ex.Message;
                throw new NFSeCustomException(erro);
            }
        }


        /// <summary>
        /// Comprime o conteúdo XML em formato GZip e retorna em Base64
        /// </summary>
        /// <param name="xmlContent">Conteúdo XML a ser comprimido</param>
        /// <returns>String Base64 com conteúdo comprimido</returns>
        public static string CompressXmlToGZipBase64(string xmlContent)
        {
            // Text is encoded as UTF-8 with no byte order mark, because Encoding.UTF8.GetBytes
            // does not add one.
            byte[] xmlBytes = System.Text.Encoding.UTF8.GetBytes(xmlContent);
            byte[] compressedBytes;

            using (var compressedStream = new MemoryStream())
            {
                // The gzip stream has to be disposed before ToArray, because disposal writes the
                // final block and footer; reading earlier would give a truncated archive.
                using (var gzipStream = new GZipStream(compressedStream, CompressionMode.Compress))
                {
                    gzipStream.Write(xmlBytes, 0, xmlBytes.Length);
                }
                // Disposing the gzip stream also closes the MemoryStream, but ToArray still
                // returns its contents after close.
                compressedBytes = compressedStream.ToArray();
            }

            return Convert.ToBase64String(compressedBytes);
        }

        /// <summary>
        /// Descomprime uma string Base64 contendo conteúdo XML em GZip
        /// </summary>
        /// <param name="base64String">String Base64 com conteúdo comprimido em GZip</param>
        /// <returns>Conteúdo XML descomprimido como string</returns>
        public static string DecompressGZipBase64ToXml(string base64String)
        {
            // Invalid Base64 throws FormatException, and data that is not gzip throws from the
            // read below; neither is caught here.
            byte[] compressedBytes = Convert.FromBase64String(base64String);
            byte[] decompressedBytes;

            using (var compressedStream = new MemoryStream(compressedBytes))
            using (var gzipStream = new GZipStream(compressedStream, CompressionMode.Decompress))
            using (var resultStream = new MemoryStream())
            {
                gzipStream.CopyTo(resultStream);
                decompressedBytes = resultStream.ToArray();
            }

            // The bytes are decoded as UTF-8, and a leading byte order mark, if present, stays in
            // the string as a character.
            return System.Text.Encoding.UTF8.GetString(decompressedBytes);
        }

        #endregion

    }
}
