namespace Jalritor.NFS_e.IssDSF_1_0.Serializacao.EnvioLoteRPS
{
    /// <summary>
    /// How the batch reaches the city (the header's MetodoEnvio): the program sends it by web service.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://localhost:8080/WsNFe2/tp")]
    [System.SerializableAttribute()]
    public enum tpMetodoEnvio
    {
        /// <remarks/>
        WS,
    }
}
