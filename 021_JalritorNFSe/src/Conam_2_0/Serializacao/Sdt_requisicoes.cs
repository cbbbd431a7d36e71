// Request documents of the provider's web service (ws_nfe PROCESSARPS, CONSULTAPROTOCOLO,
// CONSULTANOTASPROTOCOLO and CANCELANOTAELETRONICA), with the members this provider's code fills.
// Each one carries the login (user and taxpayer tokens) ahead of its own data.
using System;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Conam_2_0.Serializacao
{
    /// <summary>
    /// With no ElementName in XmlRoot, the root element is named Sdt_processarpsin, in the "NFe"
    /// namespace.
    /// </summary>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "NFe")]
    [XmlRoot(Namespace = "NFe", IsNullable = false)]
    public class Sdt_processarpsin
    {
        /// <summary>
        /// Login comes first, ahead of SDTRPS, matching the order the properties are declared in.
        /// </summary>
        public Sdt_processarpsinLogin Login { get; set; }
        public Sdt_processarpsinSDTRPS SDTRPS { get; set; }
    }

    /// <summary>
    /// Each request has its own Login class with the same two fields, so the login data must be
    /// filled into the matching type.
    /// </summary>
    [Serializable]
    [XmlType(AnonymousType = true)]
    public class Sdt_processarpsinLogin
    {
        public string CodigoUsuario { get; set; }
        public string CodigoContribuinte { get; set; }
    }

    /// <summary>
    /// The cancellation request pairs the login with a Nota, whose type Sdt_cancelanfeNota is
    /// declared elsewhere.
    /// </summary>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "NFe")]
    [XmlRoot(Namespace = "NFe", IsNullable = false)]
    public class Sdt_cancelanfe
    {
        public Sdt_cancelanfeLogin Login { get; set; }
        public Sdt_cancelanfeNota Nota { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public class Sdt_cancelanfeLogin
    {
        public string CodigoUsuario { get; set; }
        public string CodigoContribuinte { get; set; }
    }

    /// <summary>
    /// Protocolo is a plain string, and a null value leaves the element out entirely.
    /// </summary>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "NFe")]
    [XmlRoot(Namespace = "NFe", IsNullable = false)]
    public class Sdt_consultaprotocoloin
    {
        public Sdt_consultaprotocoloinLogin Login { get; set; }
        public string Protocolo { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public class Sdt_consultaprotocoloinLogin
    {
        public string CodigoUsuario { get; set; }
        public string CodigoContribuinte { get; set; }
    }

    /// <summary>
    /// Same shape as Sdt_consultaprotocoloin, but the root name differs, so the two requests can't
    /// be swapped.
    /// </summary>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "NFe")]
    [XmlRoot(Namespace = "NFe", IsNullable = false)]
    public class Sdt_consultanotasprotocoloin
    {
        public Sdt_consultanotasprotocoloinLogin Login { get; set; }
        public string Protocolo { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true)]
    public class Sdt_consultanotasprotocoloinLogin
    {
        public string CodigoUsuario { get; set; }
        public string CodigoContribuinte { get; set; }
    }
}
