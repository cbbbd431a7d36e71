/*
 * Lists the state codes that the ABRASF 2.04 address writes in its Uf element, and XmlSerializer
 * writes each member by its own name.
 */
using System.Xml.Serialization;

namespace Jalritor.NFS_e.EL_2_04.Serializacao
{
    /// <summary>
    /// The states of the ABRASF 2.04 layout (tsUf).
    /// </summary>
    [XmlType(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public enum tsUf
    {
        /// <summary>
        /// AC is the first member, so its value is 0, and an unset tcEndereco.Uf goes out as AC
        /// because that field has no flag to leave it out.
        /// </summary>
        AC,
        AL,
        AM,
        AP,
        BA,
        CE,
        DF,
        ES,
        GO,
        MA,
        MG,
        MS,
        MT,
        PA,
        PB,
        PE,
        PI,
        PR,
        RJ,
        RN,
        RO,
        RR,
        RS,
        SC,
        SE,
        SP,
        TO
    }
}
