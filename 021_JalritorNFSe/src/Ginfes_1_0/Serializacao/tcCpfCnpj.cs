namespace Jalritor.NFS_e.Ginfes_1_0.Serializacao
{
    /// <summary>
    /// The taker's document as this provider's code builds and reads it: made from the number alone
    /// (eleven digits or fewer is a CPF, more is a CNPJ) and read back as that number.
    /// </summary>
    public partial class tcCpfCnpj
    {
        public tcCpfCnpj()
        {
        }

        public tcCpfCnpj(string cpfCnpj)
        {
            Item = cpfCnpj;
            ItemElementName = cpfCnpj.Length <= 11 ? ItemChoiceType.Cpf : ItemChoiceType.Cnpj;
        }

        public string GetCpfCnpj()
        {
            return Item;
        }
    }
}
