/*
 * Turns an Entidade.NFe into QR code content and passes it, with the same 180 argument, to
 * Jalritor.Util.QRCodeHelper to get either a bitmap path or an image stream. CalcularValorQRCode
 * joins fields with pipes, hashes them with SHA-1 after appending the CSC, and adds the fields and
 * hash to a URL from NotaFiscalHelper, so the CSC enters only the hash. Both public image methods
 * recompute the content on every call.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;

namespace Jalritor.NF_e.ImpressaoNFCe
{
    public class QRCodeHelper
    {
        public string RetornaCaminhoImagemQRCode(Entidade.NFe nfe)
        {
            // The path is built from the executing assembly's folder and Ide_ChaveAcessoNFe, so a
            // given key always maps to the same file.
            var pasta = System.Reflection.Assembly.GetExecutingAssembly().Location;
            pasta = Path.GetDirectoryName(pasta);

            var valorQuarCode = CalcularValorQRCode(nfe);

            string caminhoImagem = string.Format("{0}\\QrCode_{1}.bmp", pasta, nfe.Ide_ChaveAcessoNFe);

            return Jalritor.Util.QRCodeHelper.RetornaCaminhoImagemQRCode(valorQuarCode, caminhoImagem, 180);
        }

        public MemoryStream GerarQRCode(Entidade.NFe nfe)
        {
            string valorQuarCode = CalcularValorQRCode(nfe);
            return Jalritor.Util.QRCodeHelper.GerarQRCode(valorQuarCode, 180);
        }

        public string CalcularValorQRCode(Jalritor.NF_e.Entidade.NFe nfe)
        {
            string qrcode1 = string.Empty, tempHash = string.Empty, hashQrCode = string.Empty, urlQrCode = string.Empty;

            string chaveAcesso = nfe.Ide_ChaveAcessoNFe;
            string tipoQRCode = "2"; //versao atual
            int ambiente = nfe.Ide_Ambiente;
            string codIdCSC = nfe.CodIdToken;
            string CSC = nfe.CSC_EmpresaContribuinte;

            // Type 9 also hashes the zero-padded day, Icms_ValorNF via ValidarCampoDecimal and the
            // hex-encoded DigestValue from XmlEnvio. Other types use only chaveAcesso, tipoQRCode,
            // ambiente and codIdCSC.
            if (nfe.Ide_TipoEmissao == 9) //tipo de emissao 9 do conguão DANFE-NFC-e
            {
                //parte 1, antes do SHA-1
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(nfe.XmlEnvio);
                // Reads the first DigestValue element. If XmlEnvio has none, the indexer yields
                // null and InnerText throws NullReferenceException.
                string digestvalue = ConverteParaHex(doc.GetElementsByTagName("DigestValue")[0].InnerText);
                string day = (nfe.Ide_DataHoraEmissao.Day.ToString().PadLeft(2, '0'));
                string valortotalnota = UtilNFe.ValidarCampo.ValidarCampoDecimal(nfe.Icms_ValorNF, 2, '.');

                //parte 1, para SHA-1
                qrcode1 = string.Format("{0}|{1}|{2}|{3}|{4}|{5}|{6}",
                    chaveAcesso, tipoQRCode, ambiente, day, valortotalnota, digestvalue, codIdCSC);

                //parte 2, para o SHA-1
                tempHash = string.Format("{0}{1}", qrcode1, CSC);

                //parte 2, SHA-1
                hashQrCode = ConverterParaSHA1(tempHash);
            }
            else //emissao normal
            {
                //parte 1, antes do SHA-1
                qrcode1 = string.Format("{0}|{1}|{2}|{3}",
                    chaveAcesso, tipoQRCode, ambiente, codIdCSC);
                //parte 2, para o SHA-1
                tempHash = string.Format("{0}{1}", qrcode1, CSC);
                //parte 2, SHA-1
                hashQrCode = ConverterParaSHA1(tempHash);
            }
            var temurl = new UtilNFe.NotaFiscalHelper().RetornaURLQrCode(nfe);
            // The result has the shape url?p=field1|...|fieldN|HASH, where HASH is 40 uppercase
            // hex digits.
            urlQrCode = string.Format("{0}?p={1}|{2}", temurl, qrcode1, hashQrCode);

            return urlQrCode;
        }
        private string ConverterParaSHA1(string valor, bool removerBarras = true)
        {
            UTF8Encoding encoder = new UTF8Encoding();
            byte[] bytesWord = encoder.GetBytes(valor);
            System.Security.Cryptography.SHA1CryptoServiceProvider sha = new System.Security.Cryptography.SHA1CryptoServiceProvider();

            byte[] saidaHashBinario = sha.ComputeHash(bytesWord);

            // ToString yields uppercase pairs joined by dashes, as in "0A-1B". Removing the dashes
            // gives "0A1B", so SHA-1's 20 bytes become 40 characters.
            string saidaHash = BitConverter.ToString(saidaHashBinario);
            if (removerBarras)
                saidaHash = saidaHash.Replace("-", "");

            return saidaHash;
        }

        /// <summary>
        /// Writes each UTF-16 code unit as lowercase hex with no padding, so "Ab" gives "4162".
        /// Codes below 0x10 give a single digit. usarCaixaBaixa lowercases the input, not the hex.
        /// </summary>
        private string ConverteParaHex(string valor, bool usarCaixaBaixa = false)
        {
            if (usarCaixaBaixa)
                valor = valor.ToLower();

            StringBuilder sb = new StringBuilder();

            foreach (char c in valor)
            {
                sb.Append(((short)c).ToString("x"));
            }
            return sb.ToString();
        }
    }
}
