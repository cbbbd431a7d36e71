/*
 * Column alignment as left, right or centre, with values 1 to 3; the default 0 names none of them.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FonteDados
{
    public enum TipoAlinhamentoColunas
    {
        [Description("Esquerda")]
        Left = 1,
        [Description("Direita")]
        Right = 2,
        [Description("Centralizado")]
        Center = 3
    }
}
