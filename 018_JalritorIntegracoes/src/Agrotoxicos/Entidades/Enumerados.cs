using System.ComponentModel;

namespace Jalritor.Integracoes.Agrotoxicos.Entidades
{
    /// <summary>
    /// The Description text is a display label; for SIGEN it differs from the member name.
    /// </summary>
    public class Enumerados
    {
        /// <summary>
        /// Tipo da integração RenasemOnline Agrotoxicos
        /// </summary>
        public enum TipoIntegracao
        {
            /// <summary>
            /// The numeric values may be stored or exchanged, so existing members must keep their
            /// numbers.
            /// </summary>
            [Description("SIGA")]
            SIGA = 1,
            [Description("SISDEV")]
            SISDEV = 2,
            [Description("SIGEN+")]
            SIGEN = 3,
            [Description("SIDAGO")]
            SIDAGO = 4
        }

        /// <summary>
        /// Tipo das Unidades de Medidas dos Receituários
        /// </summary>
        public enum TipoUnidadesMedidas
        {
            [Description("Área a Tratar")]
            Area_Tratar = 1,
            [Description("Embalagem")]
            Embalagem = 2,
            [Description("Dosagem")]
            Dosagem = 3
        }
    }
}
