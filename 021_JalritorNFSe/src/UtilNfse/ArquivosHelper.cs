using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.Util;
using System;
using System.Xml;

namespace Jalritor.NFS_e.UtilNfse
{
    internal class AjustaRetorno
    {
        /// <summary>
        /// Only the first character can be removed. ASCII encoding turns any non-ASCII character
        /// into '?' (63), so a leading byte-order mark, any other non-ASCII first character, or a
        /// literal '?' is dropped. The rest of the text is returned unchanged.
        /// </summary>
        internal static string RemoveCaracteresEspeciaisXML(string xml)
        {
            string stringChar = "";
            byte[] charAsByte;
            int i = 0;
            for (; i < xml.Length; i++)
            {
                stringChar += xml[i].ToString();
                charAsByte = System.Text.Encoding.ASCII.GetBytes(stringChar);
                if (i == 0 && charAsByte[0] == 63)
                {
                    xml = xml.Remove(0, 1);
                    break;
                }
            }

            return xml;
        }

        /// <summary>
        /// Decodes the common HTML entities and turns every '&amp;' into the letter "e", so the
        /// result has no ampersands left.
        /// </summary>
        internal static string SubstituiCaracteresEspeciaisHTML(string texto)
        {
            if (String.IsNullOrWhiteSpace(texto))
                return texto;

            var dicionario = new System.Collections.Generic.Dictionary<string, string>()
            {
                 {"&lt;", "<"},
                 {"&gt;", ">"},
                 {"&quot;", "\""},
                 {"&#39;", "'"},
                 {"&amp;", "e"}, //este tem que ficar aqui para cima, antes do "&" simples
                 {"&", "e"}
            };

            var resultado = new System.Text.StringBuilder(texto);
            // Replacements run in insertion order. "&amp;" must be handled before the bare "&", or
            // "&amp;" would become "eamp;".
            foreach (var item in dicionario)
            {
                resultado = resultado.Replace(item.Key, item.Value);
            }

            return resultado.ToString();
        }

        /// <summary>
        /// Verifica se a mensagem do que está vindo da prefeitura já está contida dentro da mensagem que está sendo enviada pelo sistema.
        /// </summary>
        internal static bool VerificaObservacoesDuplicadas(string mensagemAdicional, string mensagemAdicionalPrefeitura)
        {
            // Both texts are upper-cased, HTML-decoded and reduced to letters, digits and spaces
            // before comparing, so case and punctuation differences are ignored. A null argument
            // throws here.
            mensagemAdicionalPrefeitura = Evvavex.Util.TextoHelper.SomenteLetrasNumeros(Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(mensagemAdicionalPrefeitura.ToUpper()), false);
            mensagemAdicional = Evvavex.Util.TextoHelper.SomenteLetrasNumeros(Evvavex.Util.TextoHelper.SubstituiCaracteresHTML(mensagemAdicional.ToUpper()), false);

            // A city-hall message that is empty after cleaning never counts as a duplicate.
            if (!String.IsNullOrWhiteSpace(mensagemAdicionalPrefeitura))
                return mensagemAdicional.Contains(mensagemAdicionalPrefeitura);

            return false;
        }
    }

    public static class ArquivosHelper
    {
        internal static void SalvaArquivoRetornoTransmissao(XmlDocument xmlDoc, CAD_NFSe nfse)
        {
            // The name is built only from note number and company, so a later return for the same
            // pair overwrites the earlier file.
            string nomeArquivo = String.Format("retornoTransmissaoNFSe_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);

            var mesAmoPath = new Path_Arquivos(nfse.DataEmissao);
            var arquivoPath = mesAmoPath.NFSe_RetornoTransmissao + "\\" + nomeArquivo;
            xmlDoc.Save(arquivoPath);
        }

        internal static void SalvaArquivoRetornoNFSePorRPS(XmlDocument xmlDoc, CAD_NFSe nfse)
        {
            string numeroNFSeOuNota = "";
            // The city's NFS-e number is preferred in the file name. The internal note number is
            // used only while no NFS-e number has been returned.
            if (!String.IsNullOrEmpty(nfse.NumeroNFSe))
                numeroNFSeOuNota = nfse.NumeroNFSe;
            else
                numeroNFSeOuNota = nfse.NumeroNota;

            string nomeArquivo = String.Format("retornoNFSeRPS_{0}_{1}.xml", numeroNFSeOuNota, nfse.CodEmpresas);

            var mesAmoPath = new Path_Arquivos(nfse.DataEmissao);
            var arquivoPath = mesAmoPath.NFSe_RetornoRPS + "\\" + nomeArquivo;

            xmlDoc.Save(arquivoPath);
        }
    }
}
