/*
 * PIX key types are numbered 1 to 4; none is 0, so a default-initialised field holds no named
 * value.
 */
using System.ComponentModel;

namespace Jalritor.Boleto.Pagamento.UtilPagamento
{
    public enum TipoChavePIX
    {
        [Description("01 - Telefone")]
        Telefone = 1,
        [Description("02 - E-mail")]
        Email = 2,
        [Description("03 - CPF/CNPJ")]
        CPFCNPJ = 3,
        [Description("04  - Chave aleatória")]
        ChaveAleatoria = 4
    }
}
