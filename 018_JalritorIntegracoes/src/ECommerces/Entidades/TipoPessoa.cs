using System.ComponentModel;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    /// <summary>
    /// Buyer of an order: person (CPF) or company (CNPJ). PessoaFisica and PessoaJuridica are other names of the same two values.
    /// </summary>
    public enum TipoPessoa
    {
        [Description("Física")]
        Fisica = 0,
        [Description("Jurídica")]
        Juridica = 1,
        [Description("Física")]
        PessoaFisica = Fisica,
        [Description("Jurídica")]
        PessoaJuridica = Juridica
    }
}
