/*
 * Holds the result of a signature association. It exposes a success flag and a readable message
 * built from the stored texts, or from the numeric code when those texts are blank.
 */
using Evvavex.Util;

namespace Jalritor.SAT.Entidades
{
    public class RetornoAssociarAssinatura
    {
        public int CodigoRetorno { get; set; }

        public string Mensagem { get; set; }

        public string MensagemSefaz { get; set; }

        public bool AssinaturaRegistrada
        {
            get
            {
                // Only code 13000 counts as registered; every other value, including the default
                // 0, gives false.
                return CodigoRetorno == 13000;
            }
        }

        public string MensagemRetorno
        {
            get
            {
                // Because of the separating space, m is never empty. When both converted parts are
                // blank, m is only whitespace, and the code table below is used instead.
                string m = ConversorHelper.String(Mensagem) + " " + ConversorHelper.String(MensagemSefaz);
                if (!string.IsNullOrWhiteSpace(m))
                    return m.Trim();

                switch (CodigoRetorno)
                {
                    case 13000:
                        return "Assinatura do AC Registrada com sucesso!";
                    case 13001:
                        return "Código ativação inválido";
                    case 13002:
                        return "Erro de comunicação com a SEFAZ";
                    case 13003:
                        return "Assinatura fora do padrão especificado";
                    case 13004:
                        return "Erro de validação do conteúdo";
                    case 13005:
                        return "Assinatura não reconhecida pela SEFAZ";
                    case 13007:
                        return "CNPJ do contribuinte difere daquele constante da parametrização de uso";
                    case 13097:
                        return "Número de sessão inválido";
                    case 13098:
                        return "SAT em processamento. Tente novamente.";
                    case 13099:
                        return "Erro desconhecido";
                }

                // Codes outside the table, for example 13006 or 0, fall through to this text,
                // which quotes the raw number.
                return "Código de retorno " + CodigoRetorno.ToString() + " não mapeado.";
            }
        }
    }
}
