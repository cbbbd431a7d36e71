namespace Jalritor.NFS_e.Conam_2_0.Serializacao
{
    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class Sdt_processarpsinSDTRPSReg20
    {
        /// <remarks/>
        public Sdt_processarpsinSDTRPSReg20Reg20Item Reg20Item { get; set; }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class Sdt_processarpsinSDTRPSReg20Reg20Item
    {
        /// <remarks/>
        public string TipoNFS { get; set; }

        /// <remarks/>
        public string NumRps { get; set; }

        /// <remarks/>
        public string SerRps { get; set; }

        /// <remarks/>
        public string DtEmi { get; set; }

        /// <remarks/>
        public string RetFonte { get; set; }

        /// <remarks/>
        public string CodSrv { get; set; }

        /// <remarks/>
        public string DiscrSrv { get; set; }

        /// <remarks/>
        public string VlNFS { get; set; }

        /// <remarks/>
        public string VlDed { get; set; }

        /// <remarks/>
        public string DiscrDed { get; set; }

        /// <remarks/>
        public string VlBasCalc { get; set; }

        /// <remarks/>
        public string AlqIss { get; set; }

        /// <remarks/>
        public string VlIss { get; set; }

        /// <remarks/>
        public string VlIssRet { get; set; }

        /// <remarks/>
        public string CpfCnpTom { get; set; }

        /// <remarks/>
        public string RazSocTom { get; set; }

        /// <remarks/>
        public string TipoLogtom { get; set; }

        /// <remarks/>
        public string LogTom { get; set; }

        /// <remarks/>
        public string NumEndTom { get; set; }

        /// <remarks/>
        public string ComplEndTom { get; set; }

        /// <remarks/>
        public string BairroTom { get; set; }

        /// <remarks/>
        public string MunTom { get; set; }

        /// <remarks/>
        public string SiglaUFTom { get; set; }

        /// <remarks/>
        public string CepTom { get; set; }

        /// <remarks/>
        public string Telefone { get; set; }

        /// <remarks/>
        public string InscricaoMunicipal { get; set; }

        /// <remarks/>
        public string TipoLogLocPre { get; set; }

        /// <remarks/>
        public string LogLocPre { get; set; }

        /// <remarks/>
        public string NumEndLocPre { get; set; }

        /// <remarks/>
        public string ComplEndLocPre { get; set; }

        /// <remarks/>
        public string BairroLocPre { get; set; }

        /// <remarks/>
        public string MunLocPre { get; set; }

        /// <remarks/>
        public string SiglaUFLocpre { get; set; }

        /// <remarks/>
        public string CepLocPre { get; set; }

        /// <remarks/>
        public string Email1 { get; set; }

        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("Reg30Item", IsNullable = false)]
        public Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item[] Reg30 { get; set; }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class Sdt_processarpsinSDTRPSReg20Reg20ItemReg30Item
    {
        /// <remarks/>
        public string TributoSigla { get; set; }

        /// <remarks/>
        public string TributoAliquota { get; set; }

        /// <remarks/>
        public string TributoValor { get; set; }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class Sdt_processarpsinSDTRPSReg90
    {
        /// <remarks/>
        public int QtdRegNormal { get; set; }

        /// <remarks/>
        public string ValorNFS { get; set; }

        /// <remarks/>
        public string ValorISS { get; set; }

        /// <remarks/>
        public string ValorDed { get; set; }

        /// <remarks/>
        public string ValorIssRetTom { get; set; }

        /// <remarks/>
        public int QtdReg30 { get; set; }

        /// <remarks/>
        public string ValorTributos { get; set; }
    }
}
