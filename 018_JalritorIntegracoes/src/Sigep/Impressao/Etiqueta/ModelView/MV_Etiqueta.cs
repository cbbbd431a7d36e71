/*
 * Row model for the label report. The caller fills the order, address and service fields, and
 * Etiqueta.GerarImpressao writes the image fields before binding a list of these rows as data
 * source "MV_Etiqueta". The second region holds the image fields and the inputs that
 * RetornaConteudoDataMatrix reads.
 */
namespace Jalritor.Integracoes.Sigep.Impressao.Etiqueta.ModelView
{
    public class MV_Etiqueta
    {
        #region Dados Gerais
        public int Linha { get; set; }
        public int Coluna { get; set; }
        public long NumeroNota { get; set; }
        public int NumeroPedido { get; set; }
        public string NumeroContrato { get; set; }
        public int IDServico { get; set; }
        public string Descricao { get; set; }
        public int PesoObjeto { get; set; }
        public string NumeroEtiqueta { get; set; }
        public string DescricaoCliente { get; set; }
        public string EnderecoCliente { get; set; }
        public string BairroCliente { get; set; }
        /// <summary>
        /// Only its digits are used: all of them for the CEP barcode and the check digit, and the
        /// first eight in the DataMatrix text.
        /// </summary>
        public string CEPCliente { get; set; }
        public string CidadeCliente { get; set; }
        public string UFCliente { get; set; }
        public string RazaoSocialEmpresa { get; set; }
        public string EnderecoEmpresa { get; set; }
        public string BairroEmpresa { get; set; }
        public string CEPEmpresa { get; set; }
        public string CidadeEmpresa { get; set; }
        public string UFEmpresa { get; set; }
        public string LogoEmpresa { get; set; }
        #endregion

        #region Dados para Geração dos Códigos de Barra
        /// <summary>
        /// Raw PNG bytes of the service symbol, or a zero-length array when CodigoServico matches
        /// none of the listed codes.
        /// </summary>
        public byte[] SimboloEncaminhamento { get; set; }
        public string CodigoBarraNumeroEtiqueta { get; set; }
        public string CodigoBarraCEPCliente { get; set; }
        public string CodigoDataMatrix { get; set; }
        public bool AvisoRecebimento { get; set; }
        public bool MaoPropria { get; set; }
        public string NumeroCartaoPostagem { get; set; }
        /// <summary>
        /// Selects the symbol image by exact text match, and its first five characters go into the
        /// DataMatrix text.
        /// </summary>
        public string CodigoServico { get; set; }
        public string ComplementoEnderecoCliente { get; set; }
        public decimal ValorDeclarado { get; set; }
        public string NumeroEnderecoCliente { get; set; }
        public int NumeroVolume { get; set; }
        public int TotalVolume { get; set; }
        #endregion
    }
}
