/*
 * Lists channels from not informed (0) to grey (4). Each member has a label and a
 * RadComboBoxCoresParametros colour written as a six-digit hexadecimal string without a leading #.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;
    using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;

    public enum TipoCanal
    {
        [Description("Não Informado")]
        [RadComboBoxCoresParametros(CorHexadecimal = "")]
        NaoInformado = 0,
        /// <summary>
        /// Each colour matches the channel named in its label, for example 008000 is green for
        /// Canal Verde. A new channel needs both attributes.
        /// </summary>
        [Description("Canal Verde")]
        [RadComboBoxCoresParametros(CorHexadecimal = "008000")]
        CanalVerde = 1,
        [Description("Canal Amarelo")]
        [RadComboBoxCoresParametros(CorHexadecimal = "ffff00")]
        CanalAmarelo = 2,
        [Description("Canal Vermelho")]
        [RadComboBoxCoresParametros(CorHexadecimal = "ff0000")]
        CanalVermelho = 3,
        [Description("Canal Cinza")]
        [RadComboBoxCoresParametros(CorHexadecimal = "808080")]
        CanalCinza = 4
    }
}
