/*
 * Gathers the technical-contact data for an NFe and, when the issuing state supplies a CSRT,
 * stores the SHA-1 of that CSRT joined with the document Id.
 */
using Jalritor.NF_e.Entidade;
using System;
using System.Text;
using System.Security.Cryptography;

namespace Jalritor.NF_e {
	class ResponsavelTecnico {

		public string cnpj { get; private set; }
		public string contato { get; private set; }
		public string email { get; private set; }
		public string fone { get; private set; }
		public string idCSRT { get; private set; }
		public string csrt { get; private set; }
		public byte[] hashCSRT { get; private set; }

		/// <summary>
		/// Order matters: GeraHash reads csrt, which InformacoesSefazEmissora sets first.
		/// </summary>
		public ResponsavelTecnico(NFe nfe) {
			InformacoesSoftwareHouse();
			InformacoesSefazEmissora(nfe);
			GeraHash(nfe);
		}

		private void InformacoesSoftwareHouse() {
			cnpj = "00000000000000";
			contato = "Setor Desenvolvimento";
			email = "dev@softwarehouse.example";
			fone = "5400000000";
		}

		/// <summary>
		/// RS and PE set idCSRT and csrt to empty strings; any other state leaves them null.
		/// </summary>
		private void InformacoesSefazEmissora(NFe nfe) {
			switch ((Tipo_Cod_Estados_IBGE)nfe.Ide_CodUFEmitente) {
				case Tipo_Cod_Estados_IBGE.RS:
					idCSRT = string.Empty;
					csrt = string.Empty;
					break;

				case Tipo_Cod_Estados_IBGE.PE:
					idCSRT = string.Empty;
					csrt = string.Empty;
					break;
				default:
					break;
			}
		}

		private void GeraHash(NFe nfe) {
			// Null or empty csrt skips hashing, so with the switch above hashCSRT always stays
			// null.
			if (!(string.IsNullOrEmpty(csrt))) {
				var token = csrt.ToString() + nfe.Id.ToString();
				var hash = SHA1Hash(token);
				hashCSRT = hash;
			}
		}

		/// <summary>
		/// Hash SHA-1, para fins de aplicação na NF-e.
		/// </summary>
		public byte[] SHA1Hash(string input) {
			SHA1 sha = new SHA1CryptoServiceProvider();
			// ASCII encoding turns any non-ASCII character into '?' before hashing.
			Byte[] inputBytes = Encoding.ASCII.GetBytes(input);
			Byte[] hash = sha.ComputeHash(inputBytes);

			return hash;
		}
	}
}
