using System.ComponentModel;

namespace Evvavex.ClienteInfo.ConsultaCadastro.Sefaz
{
    /// <summary>
    /// The numeric values are IBGE state codes and are sent as cUF. Member names are parsed from
    /// state abbreviations, so renaming a member breaks lookups by abbreviation.
    /// </summary>
    public class Enumerados
    {
        /// <summary>
        /// Estados brasileiros com os códigos do IBGE
        /// </summary>
        public enum EstadosBrasileiros_IBGE
        {
            /// <summary>
            /// RO
            /// </summary>
            [Description("Rondônia")]
            RO = 11,
            /// <summary>
            /// AC
            /// </summary>
            [Description("Acre")]
            AC = 12,
            /// <summary>
            /// AM
            /// </summary>
            [Description("Amazonas")]
            AM = 13,
            /// <summary>
            /// RR
            /// </summary>
            [Description("Roraima")]
            RR = 14,
            /// <summary>
            /// PA
            /// </summary>
            [Description("Pará")]
            PA = 15,
            /// <summary>
            /// AP
            /// </summary>
            [Description("Amapá")]
            AP = 16,
            /// <summary>
            /// TO
            /// </summary>
            [Description("Tocantins")]
            TO = 17,
            /// <summary>
            /// MA
            /// </summary>
            [Description("Maranhão")]
            MA = 21,
            /// <summary>
            /// PI
            /// </summary>
            [Description("Piauí")]
            PI = 22,
            /// <summary>
            /// CE
            /// </summary>
            [Description("Ceará")]
            CE = 23,
            /// <summary>
            /// RN
            /// </summary>
            [Description("Rio Grande do Norte")]
            RN = 24,
            /// <summary>
            /// PB
            /// </summary>
            [Description("Paraíba")]
            PB = 25,
            /// <summary>
            /// PE
            /// </summary>
            [Description("Pernambuco")]
            PE = 26,
            /// <summary>
            /// AL
            /// </summary>
            [Description("Alagoas")]
            AL = 27,
            /// <summary>
            /// SE
            /// </summary>
            [Description("Sergipe")]
            SE = 28,
            /// <summary>
            /// BA
            /// </summary>
            [Description("Bahia")]
            BA = 29,
            /// <summary>
            /// MG
            /// </summary>
            [Description("Minas Gerais")]
            MG = 31,
            /// <summary>
            /// ES
            /// </summary>
            [Description("Espírito Santo")]
            ES = 32,
            /// <summary>
            /// RJ
            /// </summary>
            [Description("Rio de Janeiro")]
            RJ = 33,
            /// <summary>
            /// SP
            /// </summary>
            [Description("São Paulo")]
            SP = 35,
            /// <summary>
            /// PR
            /// </summary>
            [Description("Paraná")]
            PR = 41,
            /// <summary>
            /// SC
            /// </summary>
            [Description("Santa Catarina")]
            SC = 42,
            /// <summary>
            /// RS
            /// </summary>
            [Description("Rio Grande do Sul")]
            RS = 43,
            /// <summary>
            /// MS
            /// </summary>
            [Description("Mato Grosso do Sul")]
            MS = 50,
            /// <summary>
            /// MT
            /// </summary>
            [Description("Mato Grosso")]
            MT = 51,
            /// <summary>
            /// GO
            /// </summary>
            [Description("Goiás")]
            GO = 52,
            /// <summary>
            /// DF
            /// </summary>
            [Description("Distrito Federal")]
            DF = 53
        }
    }
}
