/*
 * Carries the values of one document as plain string properties with no logic. It holds header
 * fields such as identifiers, protocol, issue date and time, series and number, then an Emi_ group
 * and a Des_ group of name, registration and address fields.
 */
namespace Jalritor.NF_e.Dacce.ModelView
{
    public class MV_Dacce
    {
        public string photo { get; set; }
        public string DadosNFe { get; set; }
        public string CodBarra { get; set; }
        public string ID { get; set; }
        public string NFeProtocolo { get; set; }
        public string NFeData { get; set; }
        /// <summary>
        /// Date and time are separate strings, so whoever fills them chooses the text format;
        /// nothing here parses or checks them.
        /// </summary>
        public string dEmi { get; set; }
        public string HoraEmissao { get; set; }
        public string Correcao { get; set; }
        public string Serie { get; set; }
        public string nNF { get; set; }

        public string natOp { get; set; }
        
        public string Emi_CNPJ { get; set; }
        public string Emi_IE { get; set; }
        public string Emi_Nome { get; set; }
        public string Emi_NomeMun { get; set; }
        public string Emi_UF { get; set; }
        public string Emi_Cep { get; set; }
        public string Emi_Fone { get; set; }
        public string Emi_Lgr { get; set; }
        public string Emi_Nro { get; set; }
        public string Emi_Bairro { get; set; }
        public string Emi_IM { get; set; }
        /// <summary>
        /// EndereçoDestinatario
        /// </summary>
        public string Des_Nome { get; set; }
        public string Des_CNPJ { get; set; }
        public string Des_IE { get; set; }
        public string Des_Lgr { get; set; }
        public string Des_Bairro { get; set; }
        public string Des_NomeMun { get; set; }
        public string Des_UF { get; set; }
        public string Des_CEP { get; set; }

        /// <summary>
        /// Des_CPF sits apart from Des_CNPJ, and the class does not say which one is filled.
        /// </summary>
        public string Des_CPF { get; set; }
        
    }
}
