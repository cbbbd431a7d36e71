/*
 * DENATRAN vehicle colour codes, numbered 1 to 15 in alphabetical order with Fantasia added as 16;
 * each number is the code itself, so renumbering would change its meaning.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador de Códigos da nova codificação de cores para veículos da DENATRAN
    /// </summary>
    public enum CodigoCorDenatran
    {
        /// <summary>
        /// Codes begin at 1, so the default value of an unset field matches no colour.
        /// </summary>
        [Description("Amarelo")]
        Amarelo = 1,

        [Description("Azul")]
        Azul = 2,

        [Description("Bege")]
        Bege = 3,

        [Description("Branca")]
        Branca = 4,

        [Description("Cinza")]
        Cinza = 5,

        [Description(" Dourada")]
        Dourada = 6,

        [Description("Grená")]
        Grena = 7,

        [Description("Laranja")]
        Laranja = 8,

        [Description("Marrom")]
        Marrom = 9,

        [Description("Prata")]
        Prata = 10,

        [Description("Preta")]
        Preta = 11,

        [Description("Rosa")]
        Rosa = 12,

        [Description("Roxa")]
        Roxa = 13,

        [Description("Verde")]
        Verde = 14,

        [Description("Vermelha")]
        Vermelha = 15,

        [Description("Fantasia")]
        Fantasia = 16
    }
}
