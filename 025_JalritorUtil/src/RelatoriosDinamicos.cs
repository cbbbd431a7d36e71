/*
 * Dynamic report identifiers whose descriptions repeat the member names exactly, starting at 0
 * with RL_Estoques.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum RelatoriosDinamicos
    {
        [Description("RL_Estoques")]
        RL_Estoques = 0,

        [Description("RL_Estoque")]
        RL_Estoque = 1,

        [Description("RL_GeradorRelatorios")]
        RL_GeradorRelatorios = 2
    }
}
