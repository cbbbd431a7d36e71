/*
 * Options for whether prices update automatically, held in a byte-backed enum; 0, the default of
 * an unset field, means the general configurator is followed.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos
{
    /// <summary>
    /// Origem do tipo de precificação
    /// </summary>
    public enum ConfiguracaoAtualizarPrecosAutomaticamente : byte
    {
        [Description("Segue Configurador Geral")]
        SegueConfiguradorGeral = 0,
        [Description("Não Atualiza")]
        NaoAtualiza = 1,
        [Description("Atualiza")]
        Atualiza = 2,
        [Description("Atualiza Somente variação Positiva")]
        AtualizaSomenteVariacaoPositiva = 3,
    }

}
