/*
 * Two pauta price modes, numbered 1 and 2, with none at 0.
 */
namespace Jalritor.Impostos {
    public enum ModalidadeCalculoPrecoPauta {
        Prevalece_Maior_Valor = 1, Prevalecer_Preco_da_Pauta = 2
    }
}
