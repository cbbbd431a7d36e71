using System.ComponentModel;

namespace Jalritor.Integracoes.POS.Entidades
{
    /// <summary>
    /// Who finances a credit sale in instalments: the card issuer or the store. The PDV's device
    /// table sets 1 on rows that had no choice yet, so the issuer keeps the behaviour those rows
    /// had.
    /// </summary>
    public enum TipoParcelamento
    {
        [Description("Emissor do cartão")]
        Emissor = 1,
        [Description("Lojista")]
        Lojista = 2
    }
}
