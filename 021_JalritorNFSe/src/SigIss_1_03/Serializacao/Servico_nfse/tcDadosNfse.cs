/*
 * Holds a flat set of NFS-e data fields that the XmlSerializer reads from and writes to XML, one
 * element per public property, each property only passing values to and from a private backing
 * field. Strings become elements that are left out when null. Value-type members are written
 * unless a paired Specified flag says otherwise; that flag is set by the caller before writing and
 * by the serializer after reading. No member checks, converts or computes anything, so the XML
 * carries exactly what the caller set, and after a read the properties hold exactly what the reply
 * contained.
 */
namespace Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse
{
    #pragma warning disable
    using System.Xml.Serialization;

    /// <summary>
    /// No constructor is declared, so the compiler supplies the public parameterless one that
    /// XmlSerializer needs to create instances while reading. No member sets an Order, so elements
    /// come out in the order the serializer reflects the properties, normally their order in this
    /// class; moving a property can change the element sequence. Elements are qualified with the
    /// v1_03r2 namespace given here, which differs from the v1_03 namespace on the substitution
    /// types.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://iss.londrina.pr.gov.br/nfse/xmlschema/v1_03r2")]
    public class tcDadosNfse {
        
        /// <summary>
        /// Held as int, so a value read from XML loses any leading zeros: an element containing
        /// 00123 is read as 123 and written back as 123. Text that is not a valid Int32, such as
        /// letters or a number above 2147483647, makes Deserialize throw instead of setting the
        /// field.
        /// </summary>
        private int prestadorInscricaoMunicipalField;
        
        /// <summary>
        /// Kept as text, so punctuation and leading zeros pass through unchanged; nothing here
        /// checks length or check digits.
        /// </summary>
        private string prestadorCnpjField;
        
        private string prestadorInscricaoEstadualField;
        
        private string prestadorRazaoSocialField;
        
        private string prestadorNomeFantasiaField;
        
        private string prestadorEnderecoField;
        
        private string prestadorNumeroField;
        
        private string prestadorComplementoField;
        
        private string prestadorBairroField;
        
        /// <summary>
        /// The postal code is a string, unlike the numeric municipality code, so leading zeros
        /// survive a round trip.
        /// </summary>
        private string prestadorCepField;
        
        /// <summary>
        /// Value-type fields with no matching Specified flag are always serialized. A missing
        /// element on read leaves the default (0 for int and decimal, false for bool) and cannot
        /// be told apart from a real zero.
        /// </summary>
        private int prestadorCodigoMunicipioField;
        
        private string prestadorUfField;
        
        private int codigoTributacaoMunicipioField;
        
        /// <summary>
        /// A null value omits the element entirely, while an empty string writes an empty element,
        /// so the two cases produce different XML.
        /// </summary>
        private string discriminacaoField;
        
        /// <summary>
        /// Amounts and rates are stored as decimal, so they keep every digit of the reply, cents
        /// included, on the way in and out.
        /// </summary>
        private decimal aliquotaField;
        
        private string situacaoField;
        
        private decimal valorServicosField;
        
        private decimal valorDeducoesField;
        
        /// <summary>
        /// The serializer links this flag to valorDeducoesField through the public
        /// ValorDeducoesSpecified property: false suppresses the element on write, and on read it
        /// is set true when the element is present. It starts false, so assigning ValorDeducoes
        /// alone writes nothing.
        /// </summary>
        private bool valorDeducoesFieldSpecified;
        
        private decimal baseCalculoField;
        
        private decimal valorIssField;
        
        private bool valorIssFieldSpecified;
        
        /// <summary>
        /// Each withholding amount from here to valorInssField has its own flag, so setting one
        /// amount and its flag leaves all the others out of the XML.
        /// </summary>
        private decimal valorIrField;
        
        private bool valorIrFieldSpecified;
        
        private decimal valorPisField;
        
        private bool valorPisFieldSpecified;
        
        private decimal valorCofinsField;
        
        private bool valorCofinsFieldSpecified;
        
        private decimal valorCsllField;
        
        private bool valorCsllFieldSpecified;
        
        private decimal valorInssField;
        
        private bool valorInssFieldSpecified;
        
        /// <summary>
        /// On read the serializer accepts 1 and 0 as well as true and false; on write it always
        /// produces true or false.
        /// </summary>
        private bool issRetidoField;
        
        private decimal valorLiquidoNfseField;
        
        private int codigoMunicipioField;
        
        /// <summary>
        /// A string, so a country code with leading zeros keeps them, unlike the int municipality
        /// codes around it.
        /// </summary>
        private string codigoPaisField;
        
        /// <summary>
        /// Coded values such as this one, tomadorTipoField and regimeEspecialTributacaoField are
        /// raw ints with no enum or range check, so any Int32 is written as given.
        /// </summary>
        private int exigibilidadeISSField;
        
        private int municipioIncidenciaField;
        
        private int tomadorTipoField;
        
        private string tomadorCpfCnpjField;
        
        private string tomadorInscricaoEstadualField;
        
        private string tomadorInscricaoMunicipalField;
        
        private string tomadorRazaoSocialField;
        
        private string tomadorEnderecoField;
        
        private string tomadorNumeroField;
        
        private string tomadorComplementoField;
        
        private string tomadorBairroField;
        
        private string tomadorCepField;
        
        /// <summary>
        /// The stored value is kept even while tomadorCodigoMunicipioFieldSpecified is false; it is
        /// only left out of the XML, and reappears if the flag is later set.
        /// </summary>
        private int tomadorCodigoMunicipioField;
        
        private bool tomadorCodigoMunicipioFieldSpecified;
        
        private string tomadorUfField;
        
        /// <summary>
        /// The RPS number and the day, month and year parts below each carry their own Specified
        /// flag, so each element is emitted or left out independently of the others.
        /// </summary>
        private int rpsNumeroField;
        
        private bool rpsNumeroFieldSpecified;
        
        private string rpsSerieField;
        
        /// <summary>
        /// Day, month and year are separate ints with no date check: RpsDia 31 with RpsMes 2 is
        /// written as given.
        /// </summary>
        private int rpsDiaField;
        
        private bool rpsDiaFieldSpecified;
        
        private int rpsMesField;
        
        private bool rpsMesFieldSpecified;
        
        private int rpsAnoField;
        
        private bool rpsAnoFieldSpecified;
        
        private string observacoesField;
        
        /// <summary>
        /// The municipality is an int but its UF partner is a string, so a null UF drops only the
        /// UF element while the municipality is still written.
        /// </summary>
        private int orgaoGeradorMunicipioField;
        
        private string orgaoGeradorUfField;
        
        private string codigoObraField;
        
        private string artField;
        
        private int regimeEspecialTributacaoField;
        
        private bool regimeEspecialTributacaoFieldSpecified;
        
        /// <summary>
        /// Unlike incentivoFiscalField, this flag has no Specified partner.
        /// </summary>
        private bool optanteSimplesNacionalField;
        
        private bool incentivoFiscalField;
        
        private bool incentivoFiscalFieldSpecified;

        /// <summary>
        /// Each property in this class only reads or assigns its backing field. The ElementName
        /// fixes the tag used in both directions, so renaming the property does not change the XML,
        /// but changing ElementName does.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PrestadorInscricaoMunicipal")]
        public int PrestadorInscricaoMunicipal {
            get {
                return this.prestadorInscricaoMunicipalField;
            }
            set {
                this.prestadorInscricaoMunicipalField = value;
            }
        }
        
        /// <summary>
        /// The setter stores the string as given, without trimming, so leading or trailing spaces
        /// are sent as they are.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PrestadorCnpj")]
        public string PrestadorCnpj {
            get {
                return this.prestadorCnpjField;
            }
            set {
                this.prestadorCnpjField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PrestadorInscricaoEstadual")]
        public string PrestadorInscricaoEstadual {
            get {
                return this.prestadorInscricaoEstadualField;
            }
            set {
                this.prestadorInscricaoEstadualField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PrestadorRazaoSocial")]
        public string PrestadorRazaoSocial {
            get {
                return this.prestadorRazaoSocialField;
            }
            set {
                this.prestadorRazaoSocialField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PrestadorNomeFantasia")]
        public string PrestadorNomeFantasia {
            get {
                return this.prestadorNomeFantasiaField;
            }
            set {
                this.prestadorNomeFantasiaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PrestadorEndereco")]
        public string PrestadorEndereco {
            get {
                return this.prestadorEnderecoField;
            }
            set {
                this.prestadorEnderecoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PrestadorNumero")]
        public string PrestadorNumero {
            get {
                return this.prestadorNumeroField;
            }
            set {
                this.prestadorNumeroField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PrestadorComplemento")]
        public string PrestadorComplemento {
            get {
                return this.prestadorComplementoField;
            }
            set {
                this.prestadorComplementoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PrestadorBairro")]
        public string PrestadorBairro {
            get {
                return this.prestadorBairroField;
            }
            set {
                this.prestadorBairroField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PrestadorCep")]
        public string PrestadorCep {
            get {
                return this.prestadorCepField;
            }
            set {
                this.prestadorCepField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PrestadorCodigoMunicipio")]
        public int PrestadorCodigoMunicipio {
            get {
                return this.prestadorCodigoMunicipioField;
            }
            set {
                this.prestadorCodigoMunicipioField = value;
            }
        }
        
        /// <summary>
        /// Any text of any length or case is written; nothing restricts it to a fixed set of codes.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="PrestadorUf")]
        public string PrestadorUf {
            get {
                return this.prestadorUfField;
            }
            set {
                this.prestadorUfField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CodigoTributacaoMunicipio")]
        public int CodigoTributacaoMunicipio {
            get {
                return this.codigoTributacaoMunicipioField;
            }
            set {
                this.codigoTributacaoMunicipioField = value;
            }
        }
        
        /// <summary>
        /// The serializer escapes characters such as &lt; and &amp; as entities on write and
        /// restores them on read, so free text needs no escaping by the caller.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Discriminacao")]
        public string Discriminacao {
            get {
                return this.discriminacaoField;
            }
            set {
                this.discriminacaoField = value;
            }
        }
        
        /// <summary>
        /// This is written with the serializer's invariant decimal formatting, with a dot as the
        /// decimal separator, whatever the current culture.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Aliquota")]
        public decimal Aliquota {
            get {
                return this.aliquotaField;
            }
            set {
                this.aliquotaField = value;
            }
        }
        
        /// <summary>
        /// Plain text; no member maps it to a code or checks its value.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Situacao")]
        public string Situacao {
            get {
                return this.situacaoField;
            }
            set {
                this.situacaoField = value;
            }
        }
        
        /// <summary>
        /// Written with the decimal's own scale: 100m gives 100 and 100.00m gives 100.00, so the
        /// caller's literal or rounding decides how many digits appear.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ValorServicos")]
        public decimal ValorServicos {
            get {
                return this.valorServicosField;
            }
            set {
                this.valorServicosField = value;
            }
        }
        
        /// <summary>
        /// Paired with ValorDeducoesSpecified: both must be set to emit the element. After reading
        /// a reply without ValorDeducoes this stays 0 and the flag stays false, which is how an
        /// absent deduction is told apart from an explicit 0.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ValorDeducoes")]
        public decimal ValorDeducoes {
            get {
                return this.valorDeducoesField;
            }
            set {
                this.valorDeducoesField = value;
            }
        }
        
        /// <summary>
        /// XmlIgnore keeps this flag from becoming an element of its own; the serializer still
        /// finds it by the Specified suffix on the property name and treats it as the switch for
        /// ValorDeducoes.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorDeducoesSpecified {
            get {
                return this.valorDeducoesFieldSpecified;
            }
            set {
                this.valorDeducoesFieldSpecified = value;
            }
        }
        
        /// <summary>
        /// Not derived from ValorServicos minus ValorDeducoes; the value set here is written
        /// unchanged.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="BaseCalculo")]
        public decimal BaseCalculo {
            get {
                return this.baseCalculoField;
            }
            set {
                this.baseCalculoField = value;
            }
        }
        
        /// <summary>
        /// Example: ValorIss = 25.50m with ValorIssSpecified left false writes no ValorIss element;
        /// setting the flag true writes 25.50.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ValorIss")]
        public decimal ValorIss {
            get {
                return this.valorIssField;
            }
            set {
                this.valorIssField = value;
            }
        }
        
        /// <summary>
        /// When a deserialized reply holds ValorIss the serializer sets this true, so code reading
        /// the amount can check it before treating a 0 as a real value.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorIssSpecified {
            get {
                return this.valorIssFieldSpecified;
            }
            set {
                this.valorIssFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ValorIr")]
        public decimal ValorIr {
            get {
                return this.valorIrField;
            }
            set {
                this.valorIrField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorIrSpecified {
            get {
                return this.valorIrFieldSpecified;
            }
            set {
                this.valorIrFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ValorPis")]
        public decimal ValorPis {
            get {
                return this.valorPisField;
            }
            set {
                this.valorPisField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorPisSpecified {
            get {
                return this.valorPisFieldSpecified;
            }
            set {
                this.valorPisFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ValorCofins")]
        public decimal ValorCofins {
            get {
                return this.valorCofinsField;
            }
            set {
                this.valorCofinsField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorCofinsSpecified {
            get {
                return this.valorCofinsFieldSpecified;
            }
            set {
                this.valorCofinsFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ValorCsll")]
        public decimal ValorCsll {
            get {
                return this.valorCsllField;
            }
            set {
                this.valorCsllField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorCsllSpecified {
            get {
                return this.valorCsllFieldSpecified;
            }
            set {
                this.valorCsllFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ValorInss")]
        public decimal ValorInss {
            get {
                return this.valorInssField;
            }
            set {
                this.valorInssField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorInssSpecified {
            get {
                return this.valorInssFieldSpecified;
            }
            set {
                this.valorInssFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="IssRetido")]
        public bool IssRetido {
            get {
                return this.issRetidoField;
            }
            set {
                this.issRetidoField = value;
            }
        }
        
        /// <summary>
        /// Nothing here derives this from the other amounts. Whatever the caller assigns is sent as
        /// is.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ValorLiquidoNfse")]
        public decimal ValorLiquidoNfse {
            get {
                return this.valorLiquidoNfseField;
            }
            set {
                this.valorLiquidoNfseField = value;
            }
        }
        
        /// <summary>
        /// CodigoMunicipio, MunicipioIncidencia and PrestadorCodigoMunicipio are separate fields;
        /// setting one does not fill the others.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CodigoMunicipio")]
        public int CodigoMunicipio {
            get {
                return this.codigoMunicipioField;
            }
            set {
                this.codigoMunicipioField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CodigoPais")]
        public string CodigoPais {
            get {
                return this.codigoPaisField;
            }
            set {
                this.codigoPaisField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="ExigibilidadeISS")]
        public int ExigibilidadeISS {
            get {
                return this.exigibilidadeISSField;
            }
            set {
                this.exigibilidadeISSField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="MunicipioIncidencia")]
        public int MunicipioIncidencia {
            get {
                return this.municipioIncidenciaField;
            }
            set {
                this.municipioIncidenciaField = value;
            }
        }
        
        /// <summary>
        /// The serializer writes whatever number is stored; no member relates it to the content of
        /// TomadorCpfCnpj.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TomadorTipo")]
        public int TomadorTipo {
            get {
                return this.tomadorTipoField;
            }
            set {
                this.tomadorTipoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TomadorCpfCnpj")]
        public string TomadorCpfCnpj {
            get {
                return this.tomadorCpfCnpjField;
            }
            set {
                this.tomadorCpfCnpjField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TomadorInscricaoEstadual")]
        public string TomadorInscricaoEstadual {
            get {
                return this.tomadorInscricaoEstadualField;
            }
            set {
                this.tomadorInscricaoEstadualField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TomadorInscricaoMunicipal")]
        public string TomadorInscricaoMunicipal {
            get {
                return this.tomadorInscricaoMunicipalField;
            }
            set {
                this.tomadorInscricaoMunicipalField = value;
            }
        }
        
        /// <summary>
        /// Nothing here truncates long names; the full string is written.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TomadorRazaoSocial")]
        public string TomadorRazaoSocial {
            get {
                return this.tomadorRazaoSocialField;
            }
            set {
                this.tomadorRazaoSocialField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TomadorEndereco")]
        public string TomadorEndereco {
            get {
                return this.tomadorEnderecoField;
            }
            set {
                this.tomadorEnderecoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TomadorNumero")]
        public string TomadorNumero {
            get {
                return this.tomadorNumeroField;
            }
            set {
                this.tomadorNumeroField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TomadorComplemento")]
        public string TomadorComplemento {
            get {
                return this.tomadorComplementoField;
            }
            set {
                this.tomadorComplementoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TomadorBairro")]
        public string TomadorBairro {
            get {
                return this.tomadorBairroField;
            }
            set {
                this.tomadorBairroField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TomadorCep")]
        public string TomadorCep {
            get {
                return this.tomadorCepField;
            }
            set {
                this.tomadorCepField = value;
            }
        }
        
        /// <summary>
        /// Unlike PrestadorCodigoMunicipio, this code has a Specified flag, so the Tomador
        /// municipality element can be left out by keeping TomadorCodigoMunicipioSpecified false.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TomadorCodigoMunicipio")]
        public int TomadorCodigoMunicipio {
            get {
                return this.tomadorCodigoMunicipioField;
            }
            set {
                this.tomadorCodigoMunicipioField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TomadorCodigoMunicipioSpecified {
            get {
                return this.tomadorCodigoMunicipioFieldSpecified;
            }
            set {
                this.tomadorCodigoMunicipioFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="TomadorUf")]
        public string TomadorUf {
            get {
                return this.tomadorUfField;
            }
            set {
                this.tomadorUfField = value;
            }
        }

        /// <summary>
        /// RpsNumeroSpecified must be set true alongside this value for the RpsNumero element to
        /// appear, while RpsSerie, a string, appears whenever it is not null, so a series can be
        /// sent without a number.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RpsNumero")]
        public int RpsNumero {
            get {
                return this.rpsNumeroField;
            }
            set {
                this.rpsNumeroField = value;
            }
        }
        
        /// <summary>
        /// Reading a reply that carries RpsNumero sets this true; if the element is absent it stays
        /// false and RpsNumero stays 0.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool RpsNumeroSpecified {
            get {
                return this.rpsNumeroFieldSpecified;
            }
            set {
                this.rpsNumeroFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RpsSerie")]
        public string RpsSerie {
            get {
                return this.rpsSerieField;
            }
            set {
                this.rpsSerieField = value;
            }
        }
        
        /// <summary>
        /// Example: RpsDia = 5 with RpsDiaSpecified true writes 5, not 05, because the int carries
        /// no padding.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RpsDia")]
        public int RpsDia {
            get {
                return this.rpsDiaField;
            }
            set {
                this.rpsDiaField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool RpsDiaSpecified {
            get {
                return this.rpsDiaFieldSpecified;
            }
            set {
                this.rpsDiaFieldSpecified = value;
            }
        }
        
        /// <summary>
        /// A month is any int here, so 13 or 0 is written as given when RpsMesSpecified is true.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RpsMes")]
        public int RpsMes {
            get {
                return this.rpsMesField;
            }
            set {
                this.rpsMesField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool RpsMesSpecified {
            get {
                return this.rpsMesFieldSpecified;
            }
            set {
                this.rpsMesFieldSpecified = value;
            }
        }
        
        /// <summary>
        /// A two-digit year such as 99 is stored and written as 99; nothing here widens it to four
        /// digits.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RpsAno")]
        public int RpsAno {
            get {
                return this.rpsAnoField;
            }
            set {
                this.rpsAnoField = value;
            }
        }
        
        /// <summary>
        /// With only RpsAnoSpecified true the XML holds a year but no day or month, since each date
        /// part is gated separately.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool RpsAnoSpecified {
            get {
                return this.rpsAnoFieldSpecified;
            }
            set {
                this.rpsAnoFieldSpecified = value;
            }
        }

        /// <summary>
        /// Observacoes, CodigoObra and Art are strings: each is omitted when null and written as an
        /// empty element when empty.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Observacoes")]
        public string Observacoes {
            get {
                return this.observacoesField;
            }
            set {
                this.observacoesField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="OrgaoGeradorMunicipio")]
        public int OrgaoGeradorMunicipio {
            get {
                return this.orgaoGeradorMunicipioField;
            }
            set {
                this.orgaoGeradorMunicipioField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="OrgaoGeradorUf")]
        public string OrgaoGeradorUf {
            get {
                return this.orgaoGeradorUfField;
            }
            set {
                this.orgaoGeradorUfField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="CodigoObra")]
        public string CodigoObra {
            get {
                return this.codigoObraField;
            }
            set {
                this.codigoObraField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Art")]
        public string Art {
            get {
                return this.artField;
            }
            set {
                this.artField = value;
            }
        }
        
        /// <summary>
        /// Written only when RegimeEspecialTributacaoSpecified is true; otherwise no element
        /// appears, even if a nonzero value was assigned.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="RegimeEspecialTributacao")]
        public int RegimeEspecialTributacao {
            get {
                return this.regimeEspecialTributacaoField;
            }
            set {
                this.regimeEspecialTributacaoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool RegimeEspecialTributacaoSpecified {
            get {
                return this.regimeEspecialTributacaoFieldSpecified;
            }
            set {
                this.regimeEspecialTributacaoFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="OptanteSimplesNacional")]
        public bool OptanteSimplesNacional {
            get {
                return this.optanteSimplesNacionalField;
            }
            set {
                this.optanteSimplesNacionalField = value;
            }
        }
        
        /// <summary>
        /// Written only when IncentivoFiscalSpecified is true, so leaving the flag false omits the
        /// element even when the value is true.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(ElementName="IncentivoFiscal")]
        public bool IncentivoFiscal {
            get {
                return this.incentivoFiscalField;
            }
            set {
                this.incentivoFiscalField = value;
            }
        }
        
        /// <summary>
        /// Set by the serializer to true when a reply contains IncentivoFiscal, which tells a sent
        /// false apart from a missing element.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool IncentivoFiscalSpecified {
            get {
                return this.incentivoFiscalFieldSpecified;
            }
            set {
                this.incentivoFiscalFieldSpecified = value;
            }
        }
    }
}
