using System.IO;
using Evvavex.Util;
using Jalritor.NF_e.Entidade;
using Jalritor.SAT.Entidades;
using Jalritor.SAT.Extrato.ModelView;
using Jalritor.Util;

namespace Jalritor.SAT.ImpressaoCfe
{
    /// <summary>
    /// Thin wrapper over Jalritor.Util.QRCodeHelper. It also builds the pipe-separated text that
    /// the receipt QR code encodes.
    /// </summary>
    public class QRCodeHelper
    {
        /// <summary>
        /// Método que gera a imagem do QRCode a partir do valor fornecido
        /// </summary>
        /// <param name="valor">Valor a ser codificado no QRCode</param>
        /// <returns>Imagem do QRCode, ou null quando o valor estiver vazio</returns>
        public MemoryStream GerarQRCode(string valor)
        {
            // Null or empty input returns null instead of an image, so callers must handle a
            // missing QR code.
            if (!string.IsNullOrEmpty(valor))
            {
                // The 180 and 0 arguments are passed through unchanged to the utility generator.
                return Jalritor.Util.QRCodeHelper.GerarQRCode(valor, 180, 0);
            }

            return null;
        }

        /// <summary>
        /// Método que calcula a string que será enviada para o QRCode
        /// </summary>
        public string CalcularValorQRCode(Jalritor.NF_e.Entidade.NFe nfe)
        {
            // Keeps only the digits of the access key, so any separators stored with the key never
            // reach the QR text.
            var idAccessKey = TextoHelper.SomenteNumeros(nfe.Ide_ChaveAcessoNFe);
            // Always 14 digits: four for the year, then two each for month, day, hour, minute and
            // second, with no separators.
            var issueDate = nfe.Ide_DataHoraEmissao.ToString("yyyyMMddHHmmss");
            // Two decimals with '.' as the separator, whatever the machine culture; 1234.5 is
            // expected to become "1234.50".
            var nfeTotalValue = FormatHelper.ValorDecimalToString(nfe.Icms_ValorNF, 2, '.');
            // Only one of CPF or CNPJ is expected to be set. C# treats a null operand as empty, so
            // the result is the filled one, or empty when neither is set.
            var customerCpfCnpj = nfe.Dest_CPF + nfe.Dest_CNPJ;
            var satSignature = nfe.Ide_AssinaturaQRCODE;

            // The field order and the '|' separators make up the QR payload. Reordering them
            // changes the printed code.
            return string.Format("{0}|{1}|{2}|{3}|{4}", idAccessKey, issueDate, nfeTotalValue, customerCpfCnpj, satSignature);
        }

        /// <summary>
        /// Método que calcula a string que será enviada para o QRCode
        /// </summary>
        public string CalcularValorQRCode(Jalritor.NF_e.Entidade.NFe cfe, RetornoCancelamento retornoCancelamento)
        {
            // For a cancellation, the key and the signature come from the device's cancellation
            // response, not from the original sale.
            var idAccessKey = TextoHelper.SomenteNumeros(retornoCancelamento.ChaveConsulta);
            var issueDate = cfe.Ide_DataHoraEmissao.ToString("yyyyMMddHHmmss");
            var nfeTotalValue = FormatHelper.ValorDecimalToString(cfe.Icms_ValorNF, 2, '.');
            var customerCpfCnpj = cfe.Dest_CPF + cfe.Dest_CNPJ;
            var satSignature = retornoCancelamento.AssinaturaQRCode;

            return string.Format("{0}|{1}|{2}|{3}|{4}", idAccessKey, issueDate, nfeTotalValue, customerCpfCnpj, satSignature);
        }
    }
}
