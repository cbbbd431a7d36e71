namespace Jalritor.NFS_e.IssNet_1_0.Serializacao.servico_enviar_lote_rps_envio
{
    [System.Serializable]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.Diagnostics.DebuggerStepThrough]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd")]
    public class tcEndereco
    {
        private string enderecoField;
        private string numeroField;
        private string complementoField;
        private string bairroField;
        private int cidadeField;
        private bool cidadeFieldSpecified;
        private string estadoField;
        private int cepField;
        private bool cepFieldSpecified;

        public string Endereco { get => enderecoField; set => enderecoField = value; }

        public string Numero { get => numeroField; set => numeroField = value; }

        public string Complemento { get => complementoField; set => complementoField = value; }

        public string Bairro { get => bairroField; set => bairroField = value; }

        public int Cidade { get => cidadeField; set => cidadeField = value; }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CidadeSpecified { get => cidadeFieldSpecified; set => cidadeFieldSpecified = value; }

        public string Estado { get => estadoField; set => estadoField = value; }

        public int Cep { get => cepField; set => cepField = value; }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CepSpecified { get => cepFieldSpecified; set => cepFieldSpecified = value; }
    }
}
