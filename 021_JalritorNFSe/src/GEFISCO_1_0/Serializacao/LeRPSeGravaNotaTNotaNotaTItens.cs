namespace Jalritor.NFS_e.GEFISCO_1_0.Serializacao {
    
    /// <summary>
    /// The invoice's item list (tItens): one Itens element per service item, in the order given.
    /// </summary>
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://tempuri.org")]
    public partial class LeRPSeGravaNotaTNotaNotaTItens {
        
        private LeRPSeGravaNotaTNotaNotaTItensItens[] itensField;
        
        [System.Xml.Serialization.XmlElementAttribute("Itens")]
        public LeRPSeGravaNotaTNotaNotaTItensItens[] Itens {
            get {
                return this.itensField;
            }
            set {
                this.itensField = value;
            }
        }
    }
}
