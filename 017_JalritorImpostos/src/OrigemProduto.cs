/*
 * Lists product origin codes, each value equal to the digit in its Description, so
 * (int)OrigemProduto._3 is 3. _99 is declared first but is not the default: a new field holds 0,
 * which is _0. Enum.GetValues lists _99 last because it sorts by value.
 */
using System.ComponentModel;

namespace Jalritor.Impostos {
    public enum OrigemProduto {
        /// <summary>
        /// 99 stays clear of the 0 to 8 digits, so casting any of those digits never lands on
        /// Ambos.
        /// </summary>
        [Description("99 - Ambos")]
        _99 = 99,
        [Description("0 - Nacional, exceto as indicadas nos códigos 3,4,5 e 8")]
        _0 = 0,
        [Description("1 - Estrangeira - Importação direta, exceto a indicada no código 6")]
        _1 = 1,
        [Description("2 - Estrangeira - Adquirida no mercado interno, exceto a indicada no código 7")]
        _2 = 2,
        [Description("3 - Nacional, mercadoria ou bem com Conteúdo de Importação superior a 40% e inferior ou igual a 70%")]
        _3 = 3,
        [Description("4 - Nacional, cuja produção tenha sido feita em conformidade com os processos produtivos básicos de que tratam as legislações citadas nos Ajustes")]
        _4 = 4,
        [Description("5 - Nacional, mercadoria ou bem com Conteúdo de Importação inferior ou igual a 40%")]
        _5 = 5,
        [Description("6 - Estrangeira - Importação direta, sem similar nacional, constante em lista da CAMEX")]
        _6 = 6,
        [Description("7 - Estrangeira - Adquirida no mercado interno, sem similar nacional, constante em lista da CAMEX")]
        _7 = 7,
        [Description("8 - Nacional, mercadoria ou bem com Conteúdo de Importação superior a 70%")]
        _8 = 8,
    }
}
