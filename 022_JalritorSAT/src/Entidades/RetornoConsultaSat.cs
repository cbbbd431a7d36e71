/*
 * Holds a status-query response as strings. It derives a readable message and a ready flag from
 * CodigoRetorno, and the two use different comparisons: the message parses the code as a number,
 * while the flag compares it as text.
 */
using System;

namespace Jalritor.SAT.Entidades
{
    public class RetornoConsultaSat
    {
        public string NumeroSessao { get; set; }
        public string CodigoRetorno { get; set; }
        public string Mensagem { get; set; }
        public string CodigoReferencia { get; set; }
        public string MensagemSefaz { get; set; }

        public string MensagemCodigoRetorno
        {
            get
            {
                try
                {

                    switch (Convert.ToInt32(CodigoRetorno))
                    {
                        case 8000:
                            return "SAT em operação. ";
                        case 8098:
                            return "SAT em processamento.";
                        case 8099:
                            return "Erro desconhecido. Informar o administrador. ";
                        case 9098:
                            // Only this code appends the library's own Mensagem to the fixed text.
                            // If Mensagem is null, the fixed text stands alone.
                            return "Não foi possível encontrar o SAT. Verifique se está ligado e conectado ao computador. " +  Mensagem;
                        case 9099:
                            return "Não foi possível encontrar o SAT. Verifique se está ligado e conectado ao computador.";
                        default:
                            return "Código de retorno " + CodigoRetorno + " não mapeado.";
                    }
                }
                catch
                {
                    // Non-numeric or out-of-range codes end up here rather than throwing from the
                    // getter.
                    return "Código de retorno " + CodigoRetorno + " não mapeado.";
                }
            }
        }

        public bool SatPronto
        {
            get
            {
                // This is an exact string match, so only "08000" yields true. A value of "8000"
                // gives false here, even though MensagemCodigoRetorno reads it as the SAT being in
                // operation.
                return CodigoRetorno == "08000";
            }
        }
    }
}
