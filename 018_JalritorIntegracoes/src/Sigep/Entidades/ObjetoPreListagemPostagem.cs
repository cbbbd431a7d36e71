/*
 * Holds one object of a pre-listing: label number, service code and ID, Cubagem as text, an
 * integer Peso, the customer's contact and address fields, invoice number, flags, declared value,
 * integer dimensions and ValorACobrar. PreListagemPostagem keeps a list of these.
 */
namespace Jalritor.Integracoes.Sigep.Entidades
{
    public class ObjetoPreListagemPostagem
    {
        public string NumeroEtiqueta { get; set; }
        public string CodigoServicoPostagem { get; set; }
        public string IDServicoPostagem { get; set; }
        public string Cubagem { get; set; }
        public int Peso { get; set; }
        public string DescricaoCliente { get; set; }
        public string TelefoneCliente { get; set; }
        public string EmailCliente { get; set; }
        public string EnderecoCliente { get; set; }
        public string ComplementoEnderecoCliente { get; set; }
        public string NumeroEnderecoCliente { get; set; }
        public string BairroCliente { get; set; }
        public string CidadeCliente { get; set; }
        public string UFCliente { get; set; }
        public string CEPCliente { get; set; }
        public long NumeroNota { get; set; }
        /// <summary>
        /// MaoPropria, AvisoRecebimento and ValorDeclarado share names with the MV_Etiqueta fields
        /// that RetornaConteudoDataMatrix turns into the MP, AR and VD letters, with VD used when
        /// the value is above zero.
        /// </summary>
        public bool MaoPropria { get; set; }
        public bool AvisoRecebimento { get; set; }
        public decimal ValorDeclarado { get; set; }
        public string TipoObjeto { get; set; }
        public int AlturaObjeto { get; set; }
        public int LarguraObjeto { get; set; }
        public int ComprimentoObjeto { get; set; }
        public int DiametroObjeto { get; set; }
        public decimal ValorACobrar { get; set; }
    }
}
