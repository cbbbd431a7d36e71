namespace Jalritor.NFS_e.GEFISCO_1_0.Serializacao {

    /// <summary>
    /// The LeRPSeGravaNota request: the notes to record (tNota), each one a Nota. Its answer
    /// carries the same notes back, filled with the number, verification code and message.
    /// </summary>
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://tempuri.org")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org", IsNullable=false)]
    public partial class LeRPSeGravaNota {

        public LeRPSeGravaNotaTNota tNota { get; set; }
    }

    /// <summary>
    /// The note list (tNota): one Nota element per note.
    /// </summary>
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://tempuri.org")]
    public partial class LeRPSeGravaNotaTNota {

        [System.Xml.Serialization.XmlElementAttribute("Nota")]
        public LeRPSeGravaNotaTNotaNota[] Nota { get; set; }
    }
}
