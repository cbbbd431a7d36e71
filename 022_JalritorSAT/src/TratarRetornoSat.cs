/*
 * Turns pipe-separated device replies into result objects for status queries, sales, cancellations
 * and signature association, assigning fields by position. When a reply has fewer fields than
 * expected, the IndexOutOfRangeException stops the filling and the partly filled object is
 * returned. Base64Decode turns Base64 text back into a UTF-8 string.
 */
using Jalritor.SAT.Entidades;
using System;

namespace Jalritor.SAT
{

    public class TratarRetornoSat
    {
        public static RetornoConsultaSat TratarRetornoConsultarSAT(string retornoSat)
        {

            // For example, "9099|9099|msg||" splits into five fields with the last two empty, so
            // all five properties get set.
            string[] campo = retornoSat.Split('|');
            RetornoConsultaSat retorno = new RetornoConsultaSat();
            try
            {
                retorno.NumeroSessao = campo[0];
                retorno.CodigoRetorno = campo[1];
                retorno.Mensagem = campo[2];
                retorno.CodigoReferencia = campo[3];
                retorno.MensagemSefaz = campo[4];
            }
            catch (IndexOutOfRangeException)
            {
                // The whole raw reply is appended to the message. A reply with no pipes, such as
                // "erro", leaves both NumeroSessao and Mensagem as "erro".
                retorno.Mensagem += retornoSat;
                return retorno;
            }
            return retorno;

        }

        public static RetornoVenda PegarRetornoVenda(string retornoSat)
        {
            string[] campo = retornoSat.Split('|');
            RetornoVenda retorno = new RetornoVenda();
            try
            {
                retorno.NumeroSessao = campo[0];
                retorno.CodigoRetorno = campo[1];
                retorno.CodigoAlerta = campo[2];
                retorno.Mensagem = campo[3];
                retorno.CodigoReferencia = campo[4];
                retorno.MensagemSefaz = campo[5];
                retorno.ArquivoCFe = campo[6];
                retorno.TimeStamp = campo[7];
                retorno.ChaveConsulta = campo[8];
                retorno.ValorTotalCFe = campo[9];
                retorno.CpfCnpj = campo[10];
                // Only the first 344 characters are kept. A shorter field raises
                // ArgumentOutOfRangeException, which reaches the caller because only
                // IndexOutOfRangeException is caught.
                retorno.AssinaturaQrCode = campo[11].Substring(0, 344);
            }
            catch (IndexOutOfRangeException)
            {
                return retorno;
            }

            return retorno;
        }

        public static RetornoCancelamento PegarRetornoCancelamento(string retornoSat)
        {
            string[] campo = retornoSat.Split('|');
            RetornoCancelamento retorno = new RetornoCancelamento();
            try
            {

                retorno.NumeroSessao = campo[0];
                retorno.CodigoRetorno = campo[1];
                retorno.CodigoAlerta = campo[2];
                retorno.Mensagem = campo[3];
                retorno.CodigoReferencia = campo[4];
                retorno.MensagemSefaz = campo[5];
                retorno.ArquivoCFe = campo[6];
                retorno.TimeStamp = campo[7];
                retorno.ChaveConsulta = campo[8];
                retorno.ValorTotalCFe = campo[9];
                retorno.CpfCnpj = campo[10];
                // Unlike the sale parser, this keeps the whole signature field.
                retorno.AssinaturaQRCode = campo[11];
            }
            catch (IndexOutOfRangeException)
            {
                return retorno;
            }
            return retorno;
        }

        public static RetornoAssociarAssinatura PegarRetornoAssociarAssinatura(string retornoSat)
        {
            string[] campo = retornoSat.Split('|');
            RetornoAssociarAssinatura retorno = new RetornoAssociarAssinatura();
            try
            {
                // Field 0 is not stored here. A reply with fewer than six fields can still return
                // with CodigoRetorno and Mensagem already set.
                retorno.CodigoRetorno = Evvavex.Util.ConversorHelper.Int(campo[1]);
                // When ValidaSomenteNumeros accepts field 2, the message is taken from field 3;
                // otherwise it is taken from field 2.
                retorno.Mensagem = Evvavex.Util.ValidacoesHelper.ValidaSomenteNumeros(campo[2]) ? campo[3] : campo[2];
                retorno.MensagemSefaz = campo[5];
            }
            catch (IndexOutOfRangeException)
            {
                return retorno;
            }
            return retorno;
        }
        public static string Base64Decode(string base64EncodedData)
        {
            // Input that is not valid Base64 throws FormatException here, and nothing in this
            // method catches it.
            var base64EncodedBytes = System.Convert.FromBase64String(base64EncodedData);
            return System.Text.Encoding.UTF8.GetString(base64EncodedBytes);
        }

    }
}
