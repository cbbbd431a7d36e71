/*
 * Builds SOAP envelopes for four file-exchange operations, posts them and reads the XML reply.
 * Every operation starts from RetornaDadosRequisicaoBase, adds its own fields, serializes the
 * typed envelope with XmlHelper and sends it through ComunicarAPI, whose SOAPAction suffix names
 * the operation. Each reply is checked for an authentication-failure phrase first and then for
 * null. The send and confirm calls also require a success phrase, while the list and receive calls
 * read the text of the first return element.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using Jalritor.Integracoes.Finnet.Entidades;
using Jalritor.Integracoes.Finnet.Model;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Serialization.Xml;

using EnviarArquivos = Jalritor.Integracoes.Finnet.Model.EnviarArquivos;
using ListarArquivos = Jalritor.Integracoes.Finnet.Model.ListarArquivos;

namespace Jalritor.Integracoes.Finnet.Metodos
{
    internal class Transfer
    {
        private Configuracao _configuracao;
        /// <summary>
        /// ComunicarAPI appends "#" and the operation name to this prefix to form the SOAPAction.
        /// </summary>
        private string _soapActionBase;

        internal Transfer(Configuracao configuracao)
        {
            _configuracao = configuracao;
            _soapActionBase = "urn:fml.webservice-edi.finnet.com.br";
        }

        /// <summary>
        /// Sends Conteudo as Base64 along with its lowercase hex MD5, and sends NomeArquivo as the
        /// file name.
        /// </summary>
        internal void Enviar()
        {
            XmlDocument xmlRetorno;

            MD5 md5 = MD5.Create();
            // Conteudo must be set, because hashing a null array throws before any request is
            // made.
            byte[] hashMd5 = md5.ComputeHash(_configuracao.Conteudo);

            StringBuilder hash = new StringBuilder();
            // Each byte becomes two lowercase hex digits, so 0x0A gives "0a" and the 16-byte
            // digest gives 32 characters.
            Array.ForEach(hashMd5, x => hash.Append(x.ToString("x2")));

            DadosRequisicao dadosRequisicaoBody = RetornaDadosRequisicaoBase();
            dadosRequisicaoBody.hash = hash.ToString();
            dadosRequisicaoBody.filename = _configuracao.NomeArquivo;
            dadosRequisicaoBody.conteudo = Convert.ToBase64String(_configuracao.Conteudo);

            EnviarArquivos envelope = new EnviarArquivos()
            {
                Body = new FinnetBody.EnviarArquivosBody()
                {
                    webserviceEnviarArquivos = dadosRequisicaoBody
                }
            };

            xmlRetorno = ComunicarAPI("EnviarArquivos", XmlHelper.Serialize<EnviarArquivos>(envelope));

            // Matching ignores case because the reply text is lowercased before each search.
            if (xmlRetorno != null && xmlRetorno.InnerText != null && xmlRetorno.InnerText.ToLower().Contains("falha na autenticacao"))
                throw new RegraDeNegocioException("Falha na autenticação. Verifique os dados de integração no cadastro do banco.");

            // Any non-null reply without the success phrase is treated as an error, and its whole
            // text becomes the exception message.
            if (xmlRetorno != null && xmlRetorno.InnerText != null && !xmlRetorno.InnerText.ToLower().Contains("executado com sucesso"))
                throw new RegraDeNegocioException(xmlRetorno.InnerText);

            if (xmlRetorno == null)
                throw new RegraDeNegocioException("Falha na comunicação com o webservice.");
        }

        /// <summary>
        /// Returns file names without requiring a success phrase, so any non-null reply that does
        /// not report an authentication failure gets parsed.
        /// </summary>
        internal List<string> Listar()
        {
            XmlDocument xmlRetorno;
            XmlNode returnNode;
            List<string> listaArquivos = new List<string>();

            ListarArquivos envelope = new ListarArquivos()
            {
                Body = new FinnetBody.ListarArquivosBody()
                {
                    webserviceListarArquivos = RetornaDadosRequisicaoBase()
                }
            };

            xmlRetorno = ComunicarAPI("ListarArquivos", XmlHelper.Serialize<ListarArquivos>(envelope));

            if (xmlRetorno != null && xmlRetorno.InnerText != null && xmlRetorno.InnerText.ToLower().Contains("falha na autenticacao"))
                throw new RegraDeNegocioException("Falha na autenticação. Verifique os dados de integração no cadastro do banco.");

            if (xmlRetorno == null)
                throw new RegraDeNegocioException("Falha na comunicação com o webservice.");

            // Takes the first element named return, with no namespace, found anywhere in the
            // reply.
            returnNode = xmlRetorno.SelectSingleNode("//return");
            if (returnNode != null)
                listaArquivos = returnNode.InnerText.Split(new[] { '\n', '\r' }, StringSplitOptions.RemoveEmptyEntries).ToList();

            return listaArquivos;
        }

        /// <summary>
        /// Requests the file named by NomeArquivo and returns the raw text of the return element,
        /// or an empty string when there is none.
        /// </summary>
        internal string Receber()
        {
            XmlDocument xmlRetorno;
            XmlNode returnNode;
            string conteudo = String.Empty;

            ReceberArquivos envelope = new ReceberArquivos()
            {
                Body = new FinnetBody.ReceberArquivosBody()
                {
                    webserviceReceberArquivos = RetornaDadosRequisicaoBase()
                }
            };

            // This affects only this request, because RetornaDadosRequisicaoBase builds a new
            // object on every call.
            envelope.Body.webserviceReceberArquivos.filename = _configuracao.NomeArquivo;

            xmlRetorno = ComunicarAPI("ReceberArquivos", XmlHelper.Serialize<ReceberArquivos>(envelope));

            if (xmlRetorno != null && xmlRetorno.InnerText != null && xmlRetorno.InnerText.ToLower().Contains("falha na autenticacao"))
                throw new RegraDeNegocioException("Falha na autenticação. Verifique os dados de integração no cadastro do banco.");

            if (xmlRetorno == null)
                throw new RegraDeNegocioException("Falha na comunicação com o webservice.");

            returnNode = xmlRetorno.SelectSingleNode("//return");
            if (returnNode != null)
                conteudo = returnNode.InnerText;


            return conteudo;
        }

        internal void Confirmar()
        {
            XmlDocument xmlRetorno;
            DadosRequisicao dadosRequisicaoBody = RetornaDadosRequisicaoBase();
            // Underscores become dots before sending, so "REM_001_TXT" becomes "REM.001.TXT". A
            // null NomeArquivo throws here.
            dadosRequisicaoBody.filename = _configuracao.NomeArquivo.Replace("_", ".");

            ConfirmarArquivos envelope = new ConfirmarArquivos()
            {
                Body = new FinnetBody.ConfirmarArquivosBody()
                {
                    webserviceConfirmarArquivos = dadosRequisicaoBody
                }
            };

            xmlRetorno = ComunicarAPI("ConfirmarArquivos", XmlHelper.Serialize<ConfirmarArquivos>(envelope));

            if (xmlRetorno != null && xmlRetorno.InnerText != null && xmlRetorno.InnerText.ToLower().Contains("falha na autenticacao"))
                throw new RegraDeNegocioException("Falha na autenticação. Verifique os dados de integração no cadastro do banco.");

            // Unlike sending, confirmation looks for the phrase "baixado com sucesso".
            if (xmlRetorno != null && xmlRetorno.InnerText != null && !xmlRetorno.InnerText.ToLower().Contains("baixado com sucesso"))
                throw new RegraDeNegocioException(xmlRetorno.InnerText);

            if (xmlRetorno == null)
                throw new RegraDeNegocioException("Falha na comunicação com o webservice.");
        }

        /// <summary>
        /// Creates a new ComunicacaoSOAP for UrlComunicacao and sets the SOAPAction, for example
        /// base plus "#ListarArquivos", and a UTF-8 XML content type. It returns the reply
        /// document, which callers check for null.
        /// </summary>
        private XmlDocument ComunicarAPI(string soapAction, XmlDocument xmlEnvio)
        {
            ComunicacaoSOAP comunicacao = new ComunicacaoSOAP(_configuracao.UrlComunicacao);
            comunicacao.asSOAPAction(_soapActionBase + "#" + soapAction).asContentType("text/xml; charset=utf-8");
            return comunicacao.Comunicar(xmlEnvio);
        }

        /// <summary>
        /// Returns a new object holding only the shared fields. Encode is always "UTF-8" because
        /// Configuracao sets it only in its initializer.
        /// </summary>
        private DadosRequisicao RetornaDadosRequisicaoBase()
        {
            return new DadosRequisicao()
            {
                usuario = _configuracao.Usuario,
                senha = _configuracao.Senha,
                caixa_postal = _configuracao.CaixaPostal,
                encode = _configuracao.Encode
            };
        }
    }
}
