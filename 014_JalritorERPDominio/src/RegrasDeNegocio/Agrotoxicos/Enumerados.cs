/*
 * Enumerations for the Agrotoxicos rules. TipoIntegracao lists the integration targets, each
 * tagged with a display description and its menu module, and TipoUnidadesMedidas lists the
 * unit-of-measure kinds.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using System.ComponentModel;
using ModuloMenu = AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos
{
    public class Enumerados
    {
        /// <summary>
        /// Default, Nenhum, NaoInformado and NaoAplicavel all share the value 0, so they are the
        /// same value. A comparison against any of them matches all four, and converting 0 back to
        /// a name yields only one of them.
        /// </summary>
        public enum TipoIntegracao
        {
            Default = 0,
            Nenhum = 0,
            NaoInformado = 0,
            NaoAplicavel = 0,
            [Description("SIGA")]
            [ModulosHelper(ModuloMenu.Agrotoxicos_Integracoes_SIGA)]
            SIGA = 1,

            [Description("SISDEV")]
            [ModulosHelper(ModuloMenu.Agrotoxicos_Integracoes_SISDEV)]
            SISDEV = 2,

            /// <summary>
            /// The Description text "SIGEN+" differs from the member name, so displays must read
            /// the attribute rather than call ToString.
            /// </summary>
            [Description("SIGEN+")]
            [ModulosHelper(ModuloMenu.Agrotoxicos_Integracoes_SIGEN)]
            SIGEN = 3,

            [Description("SIDAGO")]
            [ModulosHelper(ModuloMenu.Agrotoxicos_Integracoes_SIDAGO)]
            SIDAGO = 4
        }

        public enum TipoUnidadesMedidas
        {
            /// <summary>
            /// Default is the only member without a Description.
            /// </summary>
            Default = 0,
            [Description("Área a Tratar")]
            Area_Tratar = 1,

            [Description("Embalagem")]
            Embalagem = 2,

            [Description("Dosagem")]
            Dosagem = 3
        }
    }
}
