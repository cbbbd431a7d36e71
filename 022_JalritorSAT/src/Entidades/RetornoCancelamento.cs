/*
 * Holds a cancellation response with every field kept as a string. It derives the decoded CFe XML,
 * a cancelled flag and a readable message from those fields. The numeric getters parse
 * CodigoRetorno on each read, so a zero-padded value such as "07000" still matches code 7000.
 */
using Jalritor.SAT.Entidades;
using System;

namespace Jalritor.SAT.Entidades
{
    public class RetornoCancelamento
    {
        public string NumeroSessao { get; set; }
        public string CodigoRetorno { get; set; }
        public string CodigoAlerta { get; set; }
        public string Mensagem { get; set; }
        public string CodigoReferencia { get; set; }
        public string MensagemSefaz { get; set; }
        public string ArquivoCFe { get; set; }
        public string TimeStamp { get; set; }
        public string ChaveConsulta { get; set; }
        public string ValorTotalCFe { get; set; }
        public string CpfCnpj { get; set; }
        public string AssinaturaQRCode { get; set; }



        public string XmlAutorizado
        {
            get
            {
                // The value is decoded on every read through TratarRetornoSat.Base64Decode, and
                // nothing is cached in the object.
                return TratarRetornoSat.Base64Decode(ArquivoCFe);
            }
        }

        public bool cancelado
        {
            get
            {
                // Convert.ToInt32 turns a null code into 0, which gives false. A non-numeric
                // string such as "abc" throws FormatException out of this getter, since no catch
                // surrounds it here.
                return Convert.ToInt32(CodigoRetorno) == 7000;
            }
        }


        public string MensagemCodigoRetorno
        {
            get
            {
                try
                {

                    // This uses the same parse as cancelado, so a null code becomes 0 and lands in
                    // the default branch.
                    switch (Convert.ToInt32(CodigoRetorno))
                    {
                        case 7000:
                            return "Cupom cancelado com sucesso!";
                        case 7001:
                            return "Código ativação inválido. Verificar o código e tentar mais uma vez. ";
                        case 7002:
                            return "Cupom inválido.";
                        case 7003:
                            return "SAT bloqueado pelo contribuinte. Não é possível realizar venda ";
                        case 7004:
                            return "SAT bloqueado pela SEFAZ. Não é possível realizar venda ";
                        case 7005:
                            return "SAT bloqueado por falta de comunicação. Não é possível realizar venda até ser restabelecida a comunicação com a SEFAZ. ";
                        case 7006:
                            return "SAT bloqueado, código de ativação incorreto. Aguarde o número de minutos conforme tabela de bloqueio em caso de tentativas erradas do código de ativação ";
                        case 7007:
                            return "Erro de validação do conteúdo. ";
                        case 7098:
                            return "SAT em processamento.  Tente novamente. Em casos onde o SAT estiver processando outra função ";
                        case 7099:
                            return "Erro desconhecido no cancelamento. Informar o administrador. ";
                        default:
                            return "Código de retorno " + CodigoRetorno + " não mapeado.";
                    }
                }
                catch
                {
                    // Reached when parsing fails, for example with "abc" (FormatException) or a
                    // value beyond the int range (OverflowException), so this getter returns text
                    // instead of throwing.
                    return "Código de retorno " + CodigoRetorno + " não mapeado.";
                }

            }
        }
    }
}
