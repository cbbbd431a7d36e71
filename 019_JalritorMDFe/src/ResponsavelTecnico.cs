/*
 * Gathers the technical-contact data sent with an MDF-e and, for some issuing states, a CSRT
 * identifier and key. It then derives a SHA-1 hash from that key joined to the document Id. The
 * constructor order matters: GeraHash reads the CSRT value that InformacoesSefazEmissora sets.
 */
using Jalritor.MDF_e.Entidade;
using System.Security.Cryptography;
using System.Text;

namespace Jalritor.MDF_e
{
    public class ResponsavelTecnico
    {
        public string CNPJ { get; private set; }

        public string Contato { get; private set; }

        public string Email { get; private set; }

        public string Fone { get; private set; }

        public string IdCSRT { get; private set; }

        public string CSRT { get; private set; }

        public byte[] HashCSRT { get; private set; }

        public ResponsavelTecnico(MDFe entMdfe)
        {
            InformacoesSoftwareHouse();

            InformacoesSefazEmissora(entMdfe);

            GeraHash(entMdfe);
        }

        private void InformacoesSoftwareHouse()
        {
            CNPJ = "00000000000000";
            Contato = "Setor Desenvolvimento";
            Email = @"dev@softwarehouse.example";
            Fone = "5400000000";
        }

        private void InformacoesSefazEmissora(MDFe entMdfe)
        {
            // States other than RS and PE match no case, so IdCSRT and CSRT stay null.
            switch ((Tipo_Cod_Estados_IBGE)entMdfe.Ide_CodUFEmitente)
            {
                case (Tipo_Cod_Estados_IBGE.RS):
                    IdCSRT = string.Empty;
                    CSRT = string.Empty;
                    break;
                case (Tipo_Cod_Estados_IBGE.PE):
                    IdCSRT = string.Empty;
                    CSRT = string.Empty;
                    break;
            }
        }

        private void GeraHash(MDFe entMdfe)
        {
            // With an empty or null CSRT no hash is computed and HashCSRT stays null.
            if (!string.IsNullOrEmpty(CSRT))
            {
                string Entrada = CSRT.ToString() + entMdfe.Id.ToString();
                byte[] Hash = SHA1Hash(Entrada);
                HashCSRT = Hash;
            }
        }

        public byte[] SHA1Hash(string input)
        {
            SHA1 shaM = new SHA1CryptoServiceProvider();
            // ASCII encoding turns any non-ASCII character into '?' before hashing.
            byte[] temp = Encoding.ASCII.GetBytes(input);
            return shaM.ComputeHash(temp);
        }
    }
}
