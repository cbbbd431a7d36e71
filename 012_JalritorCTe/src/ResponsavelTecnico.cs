/*
 * Builds the technical-contact record for a CT-e: fixed contact fields, then CSRT values picked by
 * the issuer's state code, then a SHA-1 hash of the CSRT followed by the document id. The
 * constructor must run these steps in this order, because the hash reads the csrt that the state
 * step sets.
 */
using System;
using System.Text;
using System.Security.Cryptography;

namespace Jalritor.CT_e
{
    class ResponsavelTecnico
    {
        public string cnpj { get; private set; }
        public string contato { get; private set; }
        public string email { get; private set; }
        public string fone { get; private set; }

        public string idCSRT { get; private set; }
        public string csrt { get; private set; }
        public byte[] hashCSRT { get; private set;  }

        public ResponsavelTecnico(Entidade.CTe cte) {
            InformacoesSoftwareHouse();
            InformacoesSefazEmissora(cte);
            GeraHash(cte);
        }
        private void InformacoesSoftwareHouse() {
            cnpj = "00000000000000";
            contato = "Setor Desenvolvimento";
            email = "dev@softwarehouse.example";
            fone = "5500000000";
        }

        /// <summary>
        /// Only the PE and RS codes assign values, both empty strings; any other state leaves
        /// idCSRT and csrt null.
        /// </summary>
        private void InformacoesSefazEmissora(Entidade.CTe cte) {
            switch ((Tipo_Cod_Estados_IBGE)cte.Ide_CodUFEmitente) {
                case Tipo_Cod_Estados_IBGE.PE:
                case Tipo_Cod_Estados_IBGE.RS:
                    idCSRT = string.Empty;
                    csrt = string.Empty;
                    break;
                default:
                    break;
            }
        }

        private void GeraHash(Entidade.CTe cte) {
            // With csrt null or empty, no hash is made and hashCSRT stays null.
            if (!String.IsNullOrEmpty(csrt)) {
                string chave = csrt.ToString() + cte.Id.ToString();
                byte[] hash = SHA1Hash(chave);
                hashCSRT = hash;
            }
        }

        public byte[] SHA1Hash(string input) {
            SHA1 sha = new SHA1CryptoServiceProvider();
            // ASCII encoding turns each non-ASCII character into '?' before hashing.
            byte[] data = Encoding.ASCII.GetBytes(input);
            return sha.ComputeHash(data);
        }
    }
}
