/*
 * Label printing settings: barcode type, font and size, printer model, rotation and the kind of
 * data in a label field. Each member has a Description with its display text. Several enums assign
 * values out of declaration order, so the numbers, not the positions, identify each choice.
 */
using System.ComponentModel;

namespace Jalritor.Util.Etiqueta
{
    /// <summary>
    /// EAN_14 is 4 and I25 is 3, so value order differs from declaration order.
    /// </summary>
    public enum CodigoBarrasTipo
    {
        [Description("CODE 128 (Padrão)")]
        Code_128 = 1,
        [Description("EAN 13")]
        EAN_13 = 2,
        [Description("EAN 14")]
        EAN_14 = 4,
        [Description("I25")]
        I25 = 3
    }
    
    /// <summary>
    /// Each value equals the number in its name and its Description, from 1 to 12.
    /// </summary>
    public enum Fonte
    {
        [Description("1")]
        _1 = 1,
        [Description("2")]
        _2 = 2,
        [Description("3")]
        _3 = 3,
        [Description("4")]
        _4 = 4,
        [Description("5")]
        _5 = 5,
        [Description("6")]
        _6 = 6,
        [Description("7")]
        _7 = 7,
        [Description("8")]
        _8 = 8,
        [Description("9")]
        _9 = 9,
        [Description("10")]
        _10 = 10,
        [Description("11")]
        _11 = 11,
        [Description("12")]
        _12 = 12
    }
    
    /// <summary>
    /// The number in the name is a position from 1 to 8, not a point size; the size is in the
    /// Description. For example, _5 has value 5 and reads "12 Pontos".
    /// </summary>
    public enum FonteSubTipo
    {
        [Description("4 Pontos")]
        _1 = 1,
        [Description("6 Pontos")]
        _2 = 2,
        [Description("8 Pontos")]
        _3 = 3,
        [Description("10 Pontos")]
        _4 = 4,
        [Description("12 Pontos")]
        _5 = 5,
        [Description("14 Pontos")]
        _6 = 6,
        [Description("18 Pontos")]
        _7 = 7,
        [Description("24 Pontos")]
        _8 = 8
    }
    
    /// <summary>
    /// Values are assigned out of order, Datamax 8 and PDF 6, so new models need an unused number
    /// and not the next position.
    /// </summary>
    public enum ModeloImpressora
    {
        [Description("Argox")]
        Argox = 1,
        [Description("Bematech")]
        Bematech = 2,
        [Description("Datamax")]
        Datamax = 8,
        [Description("Elgin")]
        Elgin = 3,
        [Description("Zebra")]
        Zebra = 4,
        [Description("Zetex - TSPL")]
        ZetexTSPL = 5,
        [Description("Zetex - WPL")]
        ZetexWPL = 7,
        [Description("Impressão em PDF")]
        PDF = 6
    }
    
    /// <summary>
    /// Values run from 1 for Normal in 90-degree steps, so Rotacao_90 is 2 and Rotacao_270 is 4.
    /// </summary>
    public enum Rotacao
    {
        [Description("Normal")]
        Rotacao_Normal = 1,
        [Description("Rotação 90º")]
        Rotacao_90 = 2,
        [Description("Rotação 180º")]
        Rotacao_180 = 3,
        [Description("Rotação 270º")]
        Rotacao_270 = 4
    }
    
    /// <summary>
    /// Values start at 1, so 0 matches no member.
    /// </summary>
    public enum TipoDados
    {
        /// <summary>
        /// Texto
        /// </summary>					
        [Description("Texto")]
        Texto = 1,
        /// <summary>
        /// Código de barra
        /// </summary>
        [Description("Código de Barras")]
        CodigoBarra = 2,
        /// <summary>
        /// Numérico
        /// </summary>					
        [Description("Numérico")]
        Numerico = 3,
        /// <summary>
        /// Códigos bidimensionais
        /// </summary>
        [Description("QR Code")]
        QrCode = 4,
        /// <summary>
        /// Imagem
        /// </summary>
        [Description("Imagem")]
        Imagem = 5
    }
}
