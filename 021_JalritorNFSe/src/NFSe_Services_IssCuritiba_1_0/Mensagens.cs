// Message documents of the provider's typed operations (svcutil style), named as its service contract names them.
namespace Jalritor.NFS_e.NFSe_Services_IssCuritiba_1_0
{
    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class CancelarLoteNfseEnvio
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class CancelarLoteNfseResposta
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class CancelarLoteRpsEnvio
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class CancelarLoteRpsResposta
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class CancelarNfseEnvio
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class CancelarNfseResposta
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class ConsultarLoteRpsEnvio
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class ConsultarLoteRpsResposta
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class ConsultarNfseEnvio
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class ConsultarNfseResposta
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class ConsultarNfseRpsEnvio
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class ConsultarNfseRpsResposta
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class ConsultarSituacaoLoteRpsEnvio
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class ConsultarSituacaoLoteRpsResposta
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class EnviarLoteRpsEnvio
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class EnviarLoteRpsResposta
    {
    }

    [System.Xml.Serialization.XmlType(AnonymousType = true, Namespace = "http://www.e-governeapps2.com.br/")]
    [System.Xml.Serialization.XmlRoot(Namespace = "http://www.e-governeapps2.com.br/", IsNullable = false)]
    public partial class ListaMensagemRetorno
    {
    }

}
