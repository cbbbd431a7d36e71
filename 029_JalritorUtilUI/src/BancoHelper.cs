/*
 * Picks a logo image path for a Brazilian bank and lists known banks with their codes and labels.
 * RetornaURLImagemBanco first maps the integer bank code through a switch, then falls back to
 * substring tests on the upper-cased name, and finally to a generic image; every path is built as
 * "~/IMG/Bancos/<name><size>.png" with a size suffix of 24 or 32. The NumeroBanco enum tags each
 * member with a Banco attribute holding its code text and label, and three reflection helpers go
 * from an integer code to a member, from a member to its code text, and from an integer code to a
 * label. A modulo-10 check digit routine and a text cleaner that strips or replaces punctuation
 * sit alongside, with no state shared by any of these methods.
 */
namespace Jalritor.Util.UI
{
    using System;
    using System.Data;
    using System.Linq;

    public static class BancoHelper
    {
        #region Retorna URL Imagem Banco
        /// <summary>
        /// Returns an application-relative image path for a bank, trying the numeric code first and
        /// the name second. Example: RetornaURLImagemBanco(341, "ITAU", 1) gives
        /// "~/IMG/Bancos/icoItau24.png", and RetornaURLImagemBanco(0, "Banco Safra") skips the
        /// code, matches SAFRA in the name and gives "~/IMG/Bancos/icoSafra32.png". nomeBanco must
        /// not be null whenever the name lookup runs, because that lookup calls ToUpper on it.
        /// </summary>
        public static String RetornaURLImagemBanco(Int32 numeroBanco, String nomeBanco, Int32 tamanho = 2)
        {
            // Starts empty so the check below can tell whether the code lookup produced a path.
            String caminhoNomeArquivo = String.Empty;

            // tamanho is turned from a size choice into the pixel suffix used in file names: 1
            // becomes 24, and every other value (the default 2, but also 0, 3 or negatives)
            // becomes 32.
            if (tamanho == 1) tamanho = 24; else tamanho = 32;

            // Codes of zero or below, which include the "000" of NumeroBanco.Indefinido, never
            // reach the switch and go straight to the name lookup.
            if (numeroBanco > 0)
                caminhoNomeArquivo = RetornaURLImagemBancoPorNumeroBanco(numeroBanco, nomeBanco, tamanho);

            // The code lookup returns a path for every positive code, its default included, so the
            // path is still empty here only when numeroBanco is zero or negative; then the name
            // alone decides the image.
            if (String.IsNullOrEmpty(caminhoNomeArquivo))
                caminhoNomeArquivo = RetornaURLImagemBancoPorDescricao(nomeBanco, tamanho);

            // An empty result is replaced by the generic BancoCaixa image with the same suffix,
            // for example "~/IMG/Bancos/BancoCaixa24.png" when tamanho was 1.
            return string.IsNullOrEmpty(caminhoNomeArquivo) ?
                String.Format("~/IMG/Bancos/BancoCaixa{0}.png", tamanho.ToString()) : caminhoNomeArquivo;
        }

        /// <summary>
        /// Maps a bank code to its logo path by a switch on the plain integer, so no zero padding
        /// is involved: 1 and 001 are the same case. Each case formats its file name with the pixel
        /// suffix already computed by the caller; code 237 is the only case that also looks at the
        /// name, and unknown codes get the generic image.
        /// </summary>
        private static string RetornaURLImagemBancoPorNumeroBanco(Int32 numeroBanco, String nomeBanco, Int32 tamanho)
        {
            // tamanho.ToString() here is always 24 or 32 when called from RetornaURLImagemBanco,
            // so file names end in "24.png" or "32.png".
            switch (numeroBanco) // Numero Banco
            {
                // Code 1 gives "~/IMG/Bancos/icoBB32.png" at the default size.
                case 1:   //BCO DO BRASIL S.A. 
                    return String.Format("~/IMG/Bancos/icoBB{0}.png", tamanho.ToString());
                // Four codes (8, 33, 351 and 353) fall through to one shared Santander image, so
                // adding another Santander code only needs a new case label here.
                case 8:   //BCO SANTANDER DO BRASIL S.A. 
                case 33:  //BCO SANTANDER DO BRASIL S.A. 
                case 351: //BCO SANTANDER DO BRASIL S.A. 
                case 353: //BCO SANTANDER DE NEGÓCIOS DO BRASIL S.A.
                    return String.Format("~/IMG/Bancos/icoSantander{0}.png", tamanho.ToString());
                case 422: // Banco Safra
                    return String.Format("~/IMG/Bancos/icoSafra{0}.png", tamanho.ToString());
                case 41: // Banrisul
                    return String.Format("~/IMG/Bancos/icoBanrisul{0}.png", tamanho.ToString());
                // Code 237 is not mapped by code alone: the name decides between the Bradesco
                // image and whatever the name lookup finds.
                case 237: // Bradesco
                    // This test is case-sensitive and runs on the raw name, spaces included;
                    // "BANCO BRADESCO S.A." matches here, while "Banco Bradesco" does not and goes
                    // to the name lookup. A null nomeBanco throws at this line.
                    if (nomeBanco.Contains("BRADESCO"))
                        return String.Format("~/IMG/Bancos/icoBradesco{0}.png", tamanho.ToString());
                    // The name lookup upper-cases and strips spaces first, so "Banco Bradesco"
                    // still ends at the Bradesco image there ("BANCOBRADESCO" contains
                    // "BRADESCO"), while a 237 name with no known token, such as "NEXT", ends at
                    // the generic BancoCaixa image.
                    return RetornaURLImagemBancoPorDescricao(nomeBanco, tamanho);
                case 104:  // Caixa Econômica Federal
                    return String.Format("~/IMG/Bancos/icoCaixa{0}.png", tamanho.ToString());
                case 399: // HSBC
                    return String.Format("~/IMG/Bancos/icoHSBC{0}.png", tamanho.ToString());
                // Only 341 maps to the Itaú image by code; other Itaú codes in the enum, such as
                // 184 or 652, reach the default below.
                case 341: // Itau Unibanco (Itaú)
                    return String.Format("~/IMG/Bancos/icoItau{0}.png", tamanho.ToString());
                case 748: // Sicredi
                    return String.Format("~/IMG/Bancos/icoSicredi{0}.png", tamanho.ToString());
                // Code 275 uses the Real image; the name lookup also reaches it for any name
                // containing "REAL" that no earlier token matched.
                case 275: // BCO DE REAL
                    return String.Format("~/IMG/Bancos/icoReal{0}.png", tamanho.ToString());
                case 745: // Citibank
                    return String.Format("~/IMG/Bancos/icoCitibank{0}.png", tamanho.ToString());
                // Codes 91 and 136 share the Unicred image through case fall-through.
                case 91:  // Unicred Central
                case 136: // Unicred
                    return String.Format("~/IMG/Bancos/icoUnicred{0}.png", tamanho.ToString());
                // Code 756 is shown with the Sicoob image file.
                case 756:  // Bancoob Bco Coop Brasileiro
                    return String.Format("~/IMG/Bancos/icoSicoob{0}.png", tamanho.ToString());
                case 707:  // Banco Daycoval
                    return String.Format("~/IMG/Bancos/icoDaycoval{0}.png", tamanho.ToString());
                case 643:  // Pine
                    return String.Format("~/IMG/Bancos/icoPine{0}.png", tamanho.ToString());
                case 604:  // BIB
                    return String.Format("~/IMG/Bancos/icoBIB{0}.png", tamanho.ToString());
                case 329:  // QI
                    return String.Format("~/IMG/Bancos/icoQI{0}.png", tamanho.ToString());
                case 274:  // BMP
                    return String.Format("~/IMG/Bancos/icoBMP{0}.png", tamanho.ToString());
                case 85:  // Ailos
                    return String.Format("~/IMG/Bancos/icoAilos{0}.png", tamanho.ToString());
                case 133:  // Cresol
                    return String.Format("~/IMG/Bancos/icoCresol{0}.png", tamanho.ToString());
                case 246:  // BCO ABC Brasil S.A.
                    return String.Format("~/IMG/Bancos/icoABCBrasil{0}.png", tamanho.ToString());
                case 4: // BNB
                    return String.Format("~/IMG/Bancos/icoBancoNordeste{0}.png", tamanho.ToString());
                case 97: // Credisis
                    return String.Format("~/IMG/Bancos/icoCredisis{0}.png", tamanho.ToString());
                case 336: // C6Bank
                    return String.Format("~/IMG/Bancos/icoC6Bank{0}.png", tamanho.ToString());
                case 218: // BS2
                    return String.Format("~/IMG/Bancos/icoBS2{0}.png", tamanho.ToString());
                case 637: //Sofisa
                    return String.Format("~/IMG/Bancos/icoSofisa{0}.png", tamanho.ToString());
                case 290: //PagSeguro
                    return String.Format("~/IMG/Bancos/icoPagSeguro{0}.png", tamanho.ToString());
                case 99: // Uniprime
                    return String.Format("~/IMG/Bancos/icoUniprime{0}.png", tamanho.ToString());
                // Code 712 uses the Ouribank image; by name, the same image is chosen for any name
                // containing "OURI".
                case 712:
                    return String.Format("~/IMG/Bancos/icoOuribank{0}.png", tamanho.ToString());
                case 460: // Una
                    return String.Format("~/IMG/Bancos/icoUna{0}.png", tamanho.ToString());
                case 461: // Asaas
                    return String.Format("~/IMG/Bancos/icoAsaas{0}.png", tamanho.ToString());
                case 84: // Sis Prime
                    return String.Format("~/IMG/Bancos/icoSisPrime{0}.png", tamanho.ToString());
                // Every code without a case, for example 77 or 403, gets
                // "~/IMG/Bancos/BancoCaixa32.png" at the default size, so this method never
                // returns an empty string.
                default:
                    return String.Format("~/IMG/Bancos/BancoCaixa{0}.png", tamanho.ToString());
            }

        }

        /// <summary>
        /// Finds a logo from the bank name alone by testing fixed tokens in order with
        /// String.Contains, which is an ordinal, case-sensitive match; the first token found
        /// decides the image and nothing after it is tested. When no token is present the generic
        /// BancoCaixa image is returned, so this method also never returns an empty string. A null
        /// name throws at the first line.
        /// </summary>
        private static String RetornaURLImagemBancoPorDescricao(string nomeBanco, Int32 tamanho)
        {
            // Normalizes the name so tokens can be written without spaces: "Banco do Brasil"
            // becomes "BANCODOBRASIL". Only spaces are removed; dots, hyphens and other characters
            // stay, which is why tokens like "B.BRASIL" and "B.DOBRASIL" carry their dots.
            nomeBanco = nomeBanco.ToUpper().Replace(" ", "");

            // Order matters because matching is by substring: "BOCOM" and "BBM" are tested before
            // "BB", so "Banco Bocom BBM" ("BANCOBOCOMBBM") gets the Bradesco image instead of the
            // BB one. Short tokens such as "BB", "QI", "UNA" or "REAL" also match inside longer
            // names; for example "CLUB BANK" becomes "CLUBBANK" and hits "BB". A new token must go
            // above any shorter token that it contains.
            if (nomeBanco.Contains("BOCOM"))
                return String.Format("~/IMG/Bancos/icoBradesco{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("BBM"))
                return String.Format("~/IMG/Bancos/icoBradesco{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("BB"))
                return String.Format("~/IMG/Bancos/icoBB{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("BANCODOBRASIL"))
                return String.Format("~/IMG/Bancos/icoBB{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("B.BRASIL"))
                return String.Format("~/IMG/Bancos/icoBB{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("B.DOBRASIL"))
                return String.Format("~/IMG/Bancos/icoBB{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("BANCOBRASIL"))
                return String.Format("~/IMG/Bancos/icoBB{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("SAFRA"))
                return String.Format("~/IMG/Bancos/icoSafra{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("BANRISUL"))
                return String.Format("~/IMG/Bancos/icoBanrisul{0}.png", tamanho.ToString()); // banrisul
            else if (nomeBanco.Contains("BANRICOMPRAS"))
                return String.Format("~/IMG/Bancos/icoBanrisul{0}.png", tamanho.ToString()); // banrisul
            else if (nomeBanco.Contains("BRADESCO"))
                return String.Format("~/IMG/Bancos/icoBradesco{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("CRESOL"))
                return String.Format("~/IMG/Bancos/icoCresol{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("HSBC"))
                return String.Format("~/IMG/Bancos/icoHSBC{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("ITAU"))
                return String.Format("~/IMG/Bancos/icoItau{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("SANTANDER"))
                return String.Format("~/IMG/Bancos/icoSantander{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("SICREDI"))
                return String.Format("~/IMG/Bancos/icoSicredi{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("REAL"))
                return String.Format("~/IMG/Bancos/icoReal{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("CITIBANK"))
                return String.Format("~/IMG/Bancos/icoCitibank{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("UNICRED"))
                return String.Format("~/IMG/Bancos/icoUnicred{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("CAIXAECONOMICAFEDERAL"))
                return String.Format("~/IMG/Bancos/icoCaixa{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("CAIXAFEDERAL"))
                return String.Format("~/IMG/Bancos/icoCaixa{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("SICOOB"))
                return String.Format("~/IMG/Bancos/icoSicoob{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("DAYCOVAL"))
                return String.Format("~/IMG/Bancos/icoDaycoval{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("PULSARPAY"))
                return String.Format("~/IMG/Bancos/icoPulsarPay{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("PINE"))
                return String.Format("~/IMG/Bancos/icoPine{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("BIB"))
                return String.Format("~/IMG/Bancos/icoBIB{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("QI"))
                return String.Format("~/IMG/Bancos/icoQI{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("BMP"))
                return String.Format("~/IMG/Bancos/icoBMP{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("NBC"))
                return String.Format("~/IMG/Bancos/icoNBC{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("AILOS"))
                return String.Format("~/IMG/Bancos/icoAilos{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("ABC"))
                return String.Format("~/IMG/Bancos/icoABCBrasil{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("ABCBrasil"))
                return String.Format("~/IMG/Bancos/icoABCBrasil{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("CREDISIS"))
                return String.Format("~/IMG/Bancos/icoCredisis{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("C6"))
                return String.Format("~/IMG/Bancos/icoC6Bank{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("C6Bank"))
                return String.Format("~/IMG/Bancos/icoC6Bank{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("BS2"))
                return String.Format("~/IMG/Bancos/icoBS2{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("SOFISA"))
                return String.Format("~/IMG/Bancos/icoSofisa{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("PAGSEGURO"))
                return String.Format("~/IMG/Bancos/icoPagSeguro{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("MODOBANK"))
                return String.Format("~/IMG/Bancos/icoModoBank{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("UNIPRIME"))
                return String.Format("~/IMG/Bancos/icoUniprime{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("OURI"))
                return String.Format("~/IMG/Bancos/icoOuribank{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("UNA"))
                return String.Format("~/IMG/Bancos/icoUna{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("ASAAS"))
                return String.Format("~/IMG/Bancos/icoAsaas{0}.png", tamanho.ToString());
            else if (nomeBanco.Contains("SISPRIME"))
                return String.Format("~/IMG/Bancos/icoSisprime{0}.png", tamanho.ToString());
            else
                return String.Format("~/IMG/Bancos/BancoCaixa{0}.png", tamanho.ToString());
        }
        #endregion

        #region Banco Enumerado
        /// <summary>
        /// Known banks as enum members whose integer values are running identifiers from 0 to 266,
        /// not bank codes; the code lives in the Banco attribute's Numero. Casting a code to this
        /// enum therefore gives a different bank: (NumeroBanco)104 is BCOITAUBBA, whose Numero is
        /// "184", while Caixa (code 104) is CAIXAECONOMICAFEDERAL = 6; PegaCodigoBancoEnumerado
        /// does the code-to-member step. Every member must carry a Banco attribute, because two
        /// helpers below index the attribute array at [0].
        /// </summary>
        public enum NumeroBanco
        {
            /// <summary>
            /// Numero "000" equals 0.ToString("000"), so PegaCodigoBancoEnumerado(0) finds this
            /// member directly and RetornaDescricaoBancoEnumerado(0) returns "000 - Indefinido"
            /// rather than an empty string.
            /// </summary>
            [Banco(Numero = "000", Descricao = "000 - Indefinido")]
            Indefinido = 0,
            [Banco(Numero = "001", Descricao = "001 - Banco do Brasil S.A.")]
            BCODOBRASIL = 1,
            /// <summary>
            /// An example of value and code differing: the value is 2 while the code is "008", and
            /// the logo switch maps code 8 to the Santander image.
            /// </summary>
            [Banco(Numero = "008", Descricao = "008 - Banco Santander Meridional S.A.")]
            SANTANDERMERIDIONAL = 2,
            [Banco(Numero = "070", Descricao = "070 - BANCO DE BRASILIA S.A.")]
            BRBBCODEBRASILIA = 3,
            [Banco(Numero = "272", Descricao = "272 - AGK CORRETORA DE CAMBIO S.A.")]
            AGKCC = 4,
            [Banco(Numero = "136", Descricao = "136 - UNICRED COOPERATIVA")]
            UNICRED = 5,
            [Banco(Numero = "104", Descricao = "104 - CAIXA ECONOMICA FEDERAL")]
            CAIXAECONOMICAFEDERAL = 6,
            [Banco(Numero = "077", Descricao = "077 - Banco Inter S.A.")]
            BANCOINTER = 7,
            [Banco(Numero = "741", Descricao = "741 - BANCO RIBEIRAO PRETO S.A.")]
            BCORIBEIRAOPRETO = 8,
            [Banco(Numero = "330", Descricao = "330 - BANCO BARI S.A.")]
            BANCOBARI = 9,
            [Banco(Numero = "739", Descricao = "739 - Banco Cetelem S.A.")]
            BCOCETELEM = 10,
            [Banco(Numero = "743", Descricao = "743 - Banco Semear S.A.")]
            BANCOSEMEAR = 11,
            [Banco(Numero = "100", Descricao = "100 - Planner Corretora de Valores S.A.")]
            PLANNERCV = 12,
            [Banco(Numero = "096", Descricao = "096 - Banco B3 S.A.")]
            BCOB3 = 13,
            [Banco(Numero = "747", Descricao = "747 - Banco Rabobank International Brasil S.A.")]
            BCORABOBANKINTLBRASIL = 14,
            [Banco(Numero = "322", Descricao = "322 - CCR DE ABELARDO LUZ")]
            CCRDEABELARDOLUZ = 15,
            [Banco(Numero = "748", Descricao = "748 - SICREDI S.A.")]
            BCOCOOPERATIVOSICREDI = 16,
            [Banco(Numero = "752", Descricao = "752 - BNP Paribas Brasil S.A.")]
            BCOBNPPARIBASBRASIL = 17,
            [Banco(Numero = "091", Descricao = "091 - UNICRED CENTRAL RS")]
            CCCMUNICREDCENTRALRS = 18,//UNICRED CENTRAL RS
            /// <summary>
            /// The logo switch sends code 399 to the HSBC image file, so this member's code and
            /// that image go together there.
            /// </summary>
            [Banco(Numero = "399", Descricao = "399 - KIRTON BANK")]
            KIRTONBANK = 19,
            [Banco(Numero = "108", Descricao = "108 - PORTOCRED S.A.")]
            PORTOCREDCFI = 20,
            [Banco(Numero = "756", Descricao = "756 - BANCO COOPERATIVO DO BRASIL")]
            BANCOOB = 21,
            [Banco(Numero = "757", Descricao = "757 - BANCO KEB HANA DO BRASIL S.A.")]
            BCOKEBHANADOBRASIL = 22,
            [Banco(Numero = "102", Descricao = "102 - XP INVESTIMENTOS S.A.")]
            XPINVESTIMENTOSCCTVM = 23,
            [Banco(Numero = "084", Descricao = "084 - SISPRIME DO BRASIL COOPERATIVA DE CRÉDITO")]
            SISPRIME = 24,
            [Banco(Numero = "180", Descricao = "180 - CM CAPITAL MARKETS CCTVM LTDA")]
            CMCAPITALMARKETSCCTVM = 25,
            [Banco(Numero = "066", Descricao = "066 - BANCO MORGAN STANLEY S.A.")]
            BCOMORGANSTANLEY = 26,
            [Banco(Numero = "015", Descricao = "015 - UBS BRASIL CCTVM S.A")]
            UBSBRASILCCTVM = 27,
            [Banco(Numero = "143", Descricao = "143 - Treviso CC S.A.")]
            TREVISOCC = 28,
            [Banco(Numero = "062", Descricao = "062 - HIPERCARD BM S.A.")]
            HIPERCARDBM = 29,
            [Banco(Numero = "074", Descricao = "074 - Banco J. Safra S.A.")]
            BCOJFRA = 30,
            [Banco(Numero = "099", Descricao = "099 - UNIPRIME CENTRAL CCC LTDA.")]
            UNIPRIMECENTRALCCC = 31,
            [Banco(Numero = "326", Descricao = "326 - PARATI - CFI S.A.")]
            PARATICFI = 32,
            [Banco(Numero = "025", Descricao = "025 - Banco Alfa S.A.")]
            BCOALFA = 33,
            [Banco(Numero = "315", Descricao = "315 - PI DTVM S.A.")]
            PIDTVM = 34,
            [Banco(Numero = "075", Descricao = "075 - Banco ABN Amro S.A.")]
            BCOABNAMRO = 35,
            [Banco(Numero = "040", Descricao = "040 - Banco Cargill S.A.")]
            BCOCARGILL = 36,
            [Banco(Numero = "307", Descricao = "307 - TERRA INVESTIMENTOS DTVM")]
            TERRAINVESTIMENTOSDTVM = 37,
            [Banco(Numero = "190", Descricao = "190 - SERVICOOP")]
            SERVICOOP = 38,
            [Banco(Numero = "296", Descricao = "296 - VISION S.A. CC")]
            VISIONCC = 39,
            [Banco(Numero = "063", Descricao = "063 - Banco Bradescard S.A.")]
            BANCOBRADESCARD = 40,
            [Banco(Numero = "191", Descricao = "191 - Nova Futura CTVM Ltda.")]
            NOVAFUTURACTVM = 41,
            [Banco(Numero = "064", Descricao = "064 - GOLDMAN SACHS DO BRASIL BO S.A.")]
            GOLDMANCHSDOBRASILBM = 42,
            [Banco(Numero = "097", Descricao = "097 - CCC NOROESTE BRASILEIRO LTDA")]
            CREDISISCENTRALDECOOPERATIVASDECREDITO = 43,
            [Banco(Numero = "016", Descricao = "016 - CCM DESP TRÂNS SC E RS")]
            SICOOBCREDITRAN = 44,
            [Banco(Numero = "299", Descricao = "299 - SOROCRED CFI S.A.")]
            SOROCREDCFI = 45,
            [Banco(Numero = "012", Descricao = "012 - Banco Inbursa S.A.")]
            BANCOINBUR = 46,
            [Banco(Numero = "003", Descricao = "003 - BANCO DA AMAZONIA S.A.")]
            BCODAAMAZONIA = 47,
            [Banco(Numero = "060", Descricao = "060 - CONFIDENCE CC S.A.")]
            CONFIDENCECC = 48,
            [Banco(Numero = "037", Descricao = "037 - Banco do Estado do Pará S.A.")]
            BCODOESTDOPA = 49,
            [Banco(Numero = "159", Descricao = "159 - Casa do Crédito S.A.")]
            CACREDITOSCM = 50,
            [Banco(Numero = "085", Descricao = "085 - Coop Central Ailos")]
            COOPCENTRALAILOS = 51,
            [Banco(Numero = "114", Descricao = "114 - Central Cooperativa de Crédito no Estado do Espírito Santo")]
            CENTRALCOOPERATIVADECREDITONOESTADODOESPIRITONTO = 52,
            [Banco(Numero = "036", Descricao = "036 - Banco Bradesco BBI S.A.")]
            BCOBBI = 53,
            [Banco(Numero = "394", Descricao = "394 - Banco Bradesco Financiamentos S.A.")]
            BCOBRADESCOFINANC = 54,
            [Banco(Numero = "004", Descricao = "004 - Banco do Nordeste do Brasil S.A.")]
            BCODONORDESTEDOBRASIL = 55,
            [Banco(Numero = "320", Descricao = "320 - BANCO CCB BRASIL S.A.")]
            BCOCCBBRASIL = 56,
            [Banco(Numero = "189", Descricao = "189 - HS FINANCEIRA")]
            HSFINANCEIRA = 57,
            [Banco(Numero = "105", Descricao = "105 - Lecca CFI S.A.")]
            LECCACFI = 58,
            [Banco(Numero = "076", Descricao = "076 - Banco KDB do Brasil S.A.")]
            BCOKDBBRASIL = 59,
            [Banco(Numero = "082", Descricao = "082 - BANCO TOPÁZIO S.A.")]
            BANCOTOPAZIO = 60,
            [Banco(Numero = "286", Descricao = "286 - CCR DE OURO")]
            CCRDEOURO = 61,
            [Banco(Numero = "093", Descricao = "093 - PÓLOCRED SCMEPP LTDA")]
            POLOCREDSCMEPP = 62,
            [Banco(Numero = "273", Descricao = "273 - CCR de São Miguel do Oeste")]
            CCRDESAOMIGUELDOOESTE = 63,
            [Banco(Numero = "290", Descricao = "290 - Pagseguro Internet S.A.")]
            PAGSEGURO = 64,
            [Banco(Numero = "157", Descricao = "157 - ICAP do Brasil CTVM Ltda.")]
            ICAPDOBRASILCTVM = 65,
            [Banco(Numero = "183", Descricao = "183 - SOCRED S.A.")]
            SOCREDSCMEPP = 66,
            [Banco(Numero = "014", Descricao = "014 - NATIXIS BRASIL S.A")]
            BCONATIXISBRASIL = 67,
            [Banco(Numero = "130", Descricao = "130 - CARUANA SCFI")]
            CARUANASCFI = 68,
            [Banco(Numero = "127", Descricao = "127 - Codepe CVC S.A.")]
            CODEPECVC = 69,
            [Banco(Numero = "079", Descricao = "079 - Banco Original do Agronegócio S.A.")]
            BCOORIGINALDOAGRO = 70,
            [Banco(Numero = "340", Descricao = "340 - SUPER PAGAMENTOS S.A.")]
            SUPERPAGAMENTOSEADMINISTRACAODEMEIOSELETRONICOS = 71,
            [Banco(Numero = "081", Descricao = "081 - BancoSeguro S.A.")]
            BANCOSEGURO = 72,
            [Banco(Numero = "133", Descricao = "133 - CRESOL CONFEDERAÇÃO")]
            CRESOLCONFEDERACAO = 73,
            [Banco(Numero = "323", Descricao = "323 - MERCADO PAGO")]
            MERCADOPAGO = 74,
            [Banco(Numero = "121", Descricao = "121 - Banco Agibank S.A.")]
            BCOAGIBANK = 75,
            [Banco(Numero = "083", Descricao = "083 - Banco da China Brasil S.A.")]
            BCODACHINABRASIL = 76,
            [Banco(Numero = "138", Descricao = "138 - Get Money CC LTDA")]
            GETMONEYCC = 77,
            [Banco(Numero = "024", Descricao = "024 - BCO BANDEPE S.A.")]
            BCOBANDEPE = 78,
            [Banco(Numero = "319", Descricao = "319 - OM DTVM LTDA")]
            OMDTVM = 79,
            [Banco(Numero = "274", Descricao = "274 - MONEY PLUS SCMEPP LTDA")]
            MONEYPLUSSCMEPP = 80,
            [Banco(Numero = "095", Descricao = "095 - Travelex Banco de Câmbio S.A.")]
            TRAVELEXBANCODECAMBIO = 81,
            [Banco(Numero = "094", Descricao = "094 - Banco Finaxis S.A.")]
            BANCOFINAXIS = 82,
            [Banco(Numero = "276", Descricao = "276 - Senff S.A.")]
            SENFFCFI = 83,
            [Banco(Numero = "092", Descricao = "092 - BRK S.A.")]
            BRKCFI = 84,
            [Banco(Numero = "047", Descricao = "047 - Banco do Estado de Sergipe S.A.")]
            BCODOESTDESE = 85,
            [Banco(Numero = "144", Descricao = "144 - BEXS BANCO DE CÂMBIO S.A")]
            BEXSBCODECAMBIO = 86,
            [Banco(Numero = "332", Descricao = "332 - Acesso")]
            ACESSO = 87,
            [Banco(Numero = "126", Descricao = "126 - BR PARTNERS BI")]
            BRPARTNERSBI = 88,
            [Banco(Numero = "325", Descricao = "325 - ÓRAMA DTVM S.A.")]
            ORAMADTVM = 89,
            [Banco(Numero = "301", Descricao = "301 - BPP Instituição de Pagamento S.A.")]
            BPPIP = 90,
            [Banco(Numero = "173", Descricao = "173 - BRL Trust DTVM S.A.")]
            BRLTRUSTDTVM = 91,
            [Banco(Numero = "331", Descricao = "331 - FRAM CAPITAL DTVM S.A.")]
            FRAMCAPITALDTVM = 92,
            [Banco(Numero = "119", Descricao = "119 - Banco Western Union")]
            BCOWESTERNUNION = 93,
            [Banco(Numero = "309", Descricao = "309 - CAMBIONET CORRETORA DE CÂMBIO LTDA.")]
            CAMBIONETCC = 94,
            [Banco(Numero = "254", Descricao = "254 - PARANÁ BANCO S.A.")]
            PARANABCO = 95,
            [Banco(Numero = "268", Descricao = "268 - BARIGUI CH")]
            BARICIAHIPOTECARIA = 96,
            [Banco(Numero = "107", Descricao = "107 - Banco Bocom BBM S.A.")]
            BCOBOCOMBBM = 97,
            [Banco(Numero = "412", Descricao = "412 - BANCO CAPITAL S.A.")]
            BCOCAPITAL = 98,
            [Banco(Numero = "124", Descricao = "124 - Banco Woori Bank do Brasil S.A.")]
            BCOWOORIBANKDOBRASIL = 99,
            [Banco(Numero = "149", Descricao = "149 - Facta S.A. - CFI")]
            FACTACFI = 100,
            [Banco(Numero = "197", Descricao = "197 - Stone Pagamentos S.A.")]
            STONEPAGAMENTOS = 101,
            [Banco(Numero = "142", Descricao = "142 - Broker Brasil CC Ltda.")]
            BROKERBRASILCC = 102,
            [Banco(Numero = "389", Descricao = "389 - Banco Mercantil do Brasil S.A.")]
            BCOMERCANTILDOBRASIL = 103,
            [Banco(Numero = "184", Descricao = "184 - Banco Itaú BBA S.A.")]
            BCOITAUBBA = 104,
            [Banco(Numero = "634", Descricao = "634 - BANCO TRIANGULO S.A.")]
            BCOTRIANGULO = 105,
            [Banco(Numero = "545", Descricao = "545 - SENSO CCVM S.A")]
            SENSOCCVM = 106,
            [Banco(Numero = "132", Descricao = "132 - ICBC do Brasil BM S.A.")]
            ICBCDOBRASILBM = 107,
            [Banco(Numero = "298", Descricao = "298 - Vip's CC Ltda.")]
            VIPSCC = 108,
            [Banco(Numero = "321", Descricao = "321 - CREFAZ SCMEPP LTDA")]
            CREFAZSCMEPP = 109,
            [Banco(Numero = "260", Descricao = "260 - Nu Pagamentos S.A.")]
            NUPAGAMENTOS = 110,
            [Banco(Numero = "129", Descricao = "129 - UBS Brasil BI S.A.")]
            UBSBRASILBI = 111,
            [Banco(Numero = "128", Descricao = "128 - MS Bank S.A. Banco de Câmbio")]
            MSBANKBCODECAMBIO = 112,
            [Banco(Numero = "194", Descricao = "194 - PARMETAL DTVM LTDA")]
            PARMETALDTVM = 113,
            [Banco(Numero = "310", Descricao = "310 - VORTX DTVM LTDA.")]
            VORTXDTVM = 114,
            [Banco(Numero = "163", Descricao = "163 - Commerzbank Brasil S.A. Banco Múltiplo")]
            COMMERZBANKBRASILBCOMULTIPLO = 115,
            [Banco(Numero = "280", Descricao = "280 - Avista S.A.")]
            AVISTACFI = 116,
            [Banco(Numero = "146", Descricao = "146 - GUITTA CC LTDA.")]
            GUITTACC = 117,
            [Banco(Numero = "343", Descricao = "343 - FFA SCMEPP LTDA")]
            FFASCMEPP = 118,
            [Banco(Numero = "279", Descricao = "279 - CCR DE PRIMAVERA DO LESTE")]
            CCRDEPRIMAVERADOLESTE = 119,
            [Banco(Numero = "335", Descricao = "335 - Banco Digio S.A.")]
            BANCODIGIO = 120,
            [Banco(Numero = "349", Descricao = "349 - AMAGGI S.A. - CRÉDITO")]
            AMAGGICFI = 121,
            [Banco(Numero = "182", Descricao = "182 - Dacasa Financeira S.A.")]
            DACAFINANCEIRASCFI = 122,
            [Banco(Numero = "278", Descricao = "278 - Genial Investimentos CVM S.A.")]
            GENIALINVESTIMENTOSCVM = 123,
            [Banco(Numero = "271", Descricao = "271 - IB CCTVM LTDA")]
            IBCCTVM = 124,
            [Banco(Numero = "021", Descricao = "021 - BANCO BANESTES S.A")]
            BCOBANESTES = 125,//BANESTES
            [Banco(Numero = "246", Descricao = "246 - Banco ABC Brasil S.A.")]
            BCOABCBRASIL = 126,
            [Banco(Numero = "292", Descricao = "292 - BS2 DISTRIBUIDORA DE TÍTULOS E INVESTIMENTOS")]
            BS2DTVM = 127,
            [Banco(Numero = "751", Descricao = "751 - Scotiabank Brasil")]
            SCOTIABANKBRASIL = 128,
            [Banco(Numero = "352", Descricao = "352 - TORO CTVM LTDA")]
            TOROCTVM = 129,
            [Banco(Numero = "208", Descricao = "208 - Banco BTG Pactual S.A.")]
            BANCOBTGPACTUAL = 130,
            [Banco(Numero = "746", Descricao = "746 - Banco Modal S.A.")]
            BCOMODAL = 131,
            [Banco(Numero = "241", Descricao = "241 - BANCO CLASSICO S.A.")]
            BCOCLASSICO = 132,
            [Banco(Numero = "336", Descricao = "336 - Banco C6 S.A.")]
            BCOC6 = 133,
            [Banco(Numero = "612", Descricao = "612 - Banco Guanabara S.A.")]
            BCOGUANABARA = 134,
            [Banco(Numero = "604", Descricao = "604 - Banco Industrial do Brasil S.A.")]
            BCOINDUSTRIALDOBRASIL = 135,
            [Banco(Numero = "505", Descricao = "505 - BANCO CREDIT SUISSE (BRL) S.A.")]
            BCOCREDITSUISSE = 136,
            [Banco(Numero = "329", Descricao = "329 - QI SCD S.A.")]
            QISCD = 137,
            [Banco(Numero = "196", Descricao = "196 - BANCO FAIR CC S.A.")]
            FAIRCC = 138,
            [Banco(Numero = "342", Descricao = "342 - Creditas SCD")]
            CREDITASSCD = 139,
            [Banco(Numero = "300", Descricao = "300 - Banco de la Nacion Argentina")]
            BCOLANACIONARGENTINA = 140,
            [Banco(Numero = "477", Descricao = "477 - Citibank N.A.")]
            CITIBANKNA = 141,
            [Banco(Numero = "266", Descricao = "266 - BANCO CEDULA S.A.")]
            BCOCEDULA = 142,
            [Banco(Numero = "122", Descricao = "122 - Banco Bradesco BERJ S.A.")]
            BCOBRADESCOBERJ = 143,
            [Banco(Numero = "376", Descricao = "376 - BANCO J.P. MORGAN S.A.")]
            BCOJPMORGAN = 144,
            [Banco(Numero = "348", Descricao = "348 - Banco XP S.A.")]
            BCOXP = 145,
            [Banco(Numero = "473", Descricao = "473 - Banco Caixa Geral")]
            BCOCAIXAGERALBRASIL = 146,
            [Banco(Numero = "745", Descricao = "745 - Banco Citibank S.A.")]
            BCOCITIBANK = 147,
            [Banco(Numero = "120", Descricao = "120 - BANCO RODOBENS S.A.")]
            BCORODOBENS = 148,
            [Banco(Numero = "265", Descricao = "265 - Banco Fator S.A.")]
            BCOFATOR = 149,
            [Banco(Numero = "007", Descricao = "007 - Banco Nacional do Desenvolvimento Social")]
            BNDES = 150,//BNDES
            [Banco(Numero = "188", Descricao = "188 - ATIVA S.A. INVESTIMENTOS")]
            ATIVAINVESTIMENTOSCCTVM = 151,
            [Banco(Numero = "134", Descricao = "134 - BGC LIQUIDEZ DTVM LTDA")]
            BGCLIQUIDEZDTVM = 152,
            [Banco(Numero = "029", Descricao = "029 - Banco Itaú Consignado S.A.")]
            BANCOITAUCONSIGNADO = 153,
            [Banco(Numero = "243", Descricao = "243 - Banco Máxima S.A.")]
            BCOMAXIMA = 154,
            [Banco(Numero = "078", Descricao = "078 - Haitong BI do Brasil S.A.")]
            HAITONGBIDOBRASIL = 155,
            [Banco(Numero = "355", Descricao = "355 - ÓTIMO SCD S.A.")]
            OTIMOSCD = 156,
            [Banco(Numero = "111", Descricao = "111 - BANCO OLIVEIRA TRUST DTVM S.A.")]
            OLIVEIRATRUSTDTVM = 157,
            [Banco(Numero = "306", Descricao = "306 - PORTOPAR DTVM LTDA")]
            PORTOPARDTVM = 158,
            [Banco(Numero = "017", Descricao = "017 - BNY Mellon Banco S.A.")]
            BNYMELLONBCO = 159,
            [Banco(Numero = "174", Descricao = "174 - PERNAMBUCANAS FINANC S.A.")]
            PERNAMBUCANASFINANCCFI = 160,//PERNAMBUCANAS FINANCIADORA SCFI
            [Banco(Numero = "495", Descricao = "495 - La Provincia de Buenos Aires Banco")]
            BCOLAPROVINCIABAIRESBCE = 161,
            [Banco(Numero = "125", Descricao = "125 - BRASIL PLURAL S.A BANCO")]
            PLURALBCOBM = 162,
            [Banco(Numero = "488", Descricao = "488 - JPMorgan Chase Bank")]
            JPMORGANCHASEBANK = 163,
            [Banco(Numero = "065", Descricao = "065 - Banco AndBank S.A.")]
            BCOANDBANK = 164,
            [Banco(Numero = "492", Descricao = "492 - ING Bank N.V.")]
            INGBANKNV = 165,
            [Banco(Numero = "145", Descricao = "145 - LEVYCAM CCV LTDA")]
            LEVYCAMCCV = 166,
            [Banco(Numero = "250", Descricao = "250 - BANCO BCV")]
            BCV = 167,
            [Banco(Numero = "354", Descricao = "354 - NECTON INVESTIMENTOS S.A CVM")]
            NECTONINVESTIMENTOSCVM = 168,
            [Banco(Numero = "253", Descricao = "253 - Bexs CC S/A")]
            BEXSCC = 169,
            [Banco(Numero = "269", Descricao = "269 - HSBC BANCO DE INVESTIMENTO")]
            HSBCBANCODEINVESTIMENTO = 170,
            [Banco(Numero = "213", Descricao = "213 - Banco Arbi S.A.")]
            BCOARBI = 171,
            [Banco(Numero = "139", Descricao = "139 - Intesa Sanpaolo Brasil S.A.")]
            INTENPAOLOBRASILBM = 172,
            [Banco(Numero = "018", Descricao = "018 - Banco Tricury S.A.")]
            BCOTRICURY = 173,
            [Banco(Numero = "422", Descricao = "422 - Banco Safra S.A.")]
            BCOFRA = 174,
            [Banco(Numero = "630", Descricao = "630 - Banco Smartbank S.A.")]
            SMARTBANK = 175,
            [Banco(Numero = "224", Descricao = "224 - Banco Fibra S.A.")]
            BCOFIBRA = 176,
            [Banco(Numero = "600", Descricao = "600 - Banco Luso Brasileiro S.A.")]
            BCOLUSOBRASILEIRO = 177,
            [Banco(Numero = "623", Descricao = "623 - Banco Pan")]
            BANCOPAN = 178,
            [Banco(Numero = "655", Descricao = "655 - Banco Votorantim S.A.")]
            BCOVOTORANTIM = 179,
            [Banco(Numero = "479", Descricao = "479 - Banco ItauBank S.A.")]
            BCOITAUBANK = 180,
            [Banco(Numero = "456", Descricao = "456 - Banco MUFG Brasil S.A.")]
            BCOMUFGBRASIL = 181,
            [Banco(Numero = "464", Descricao = "464 - Banco Sumitomo Mitsui Brasil S.A.")]
            BCOSUMITOMOMITSUIBRASIL = 182,
            [Banco(Numero = "341", Descricao = "341 - ITAÚ UNIBANCO S.A.")]
            ITAUUNIBANCO = 183,
            [Banco(Numero = "237", Descricao = "237 - Banco Bradesco S.A.")]
            BCOBRADESCO = 184,
            [Banco(Numero = "613", Descricao = "613 - Omni Banco S.A.")]
            OMNIBANCO = 185,
            [Banco(Numero = "652", Descricao = "652 - Itaú Unibanco Holding S.A.")]
            ITAUUNIBANCOHOLDING = 186,
            [Banco(Numero = "637", Descricao = "637 - BANCO SOFISA S.A.")]
            BCOSOFI = 187,
            [Banco(Numero = "653", Descricao = "653 - BANCO INDUSVAL S.A.")]
            BCOINDUSVAL = 188,  
            [Banco(Numero = "069", Descricao = "069 - Banco Crefisa S.A.")]
            BCOCREFI = 189,
            [Banco(Numero = "370", Descricao = "370 - Banco Mizuho S.A.")]
            BCOMIZUHO = 190,
            [Banco(Numero = "249", Descricao = "249 - Banco Investcred Unibanco S.A.")]
            BANCOINVESTCREDUNIBANCO = 191,
            [Banco(Numero = "318", Descricao = "318 - Banco BMG S.A.")]
            BCOBMG = 192,
            [Banco(Numero = "626", Descricao = "626 - BANCO FICSA S.A.")]
            BCOFIC = 193,
            [Banco(Numero = "270", Descricao = "270 - Sagitur CC Ltda.")]
            GITURCC = 194,
            [Banco(Numero = "366", Descricao = "366 - BANCO SOCIETE GENERALE BRASIL")]
            BCOSOCIETEGENERALEBRASIL = 195,
            [Banco(Numero = "113", Descricao = "113 - Magliano S.A.")]
            MAGLIANOCCVM = 196,
            [Banco(Numero = "131", Descricao = "131 - TULLETT PREBON BRASIL CVC LTDA")]
            TULLETTPREBONBRASILCVC = 197,
            [Banco(Numero = "011", Descricao = "011 - Credit Suisse")]
            CSUISSEHEDGINGGRIFFOCV = 198,
            [Banco(Numero = "611", Descricao = "611 - Banco Paulista S.A.")]
            BCOPAULISTA = 199,
            [Banco(Numero = "755", Descricao = "755 - BOFA MERRILL LYNCH BM S.A")]
            BOFAMERRILLLYNCHBM = 200,
            [Banco(Numero = "089", Descricao = "089 - CCR Reg da Mogiana")]
            CCRREGMOGIANA = 201,
            [Banco(Numero = "643", Descricao = "643 - Banco Pine S.A.")]
            BCOPINE = 202,
            [Banco(Numero = "140", Descricao = "140 - Easynvest - Título CV SA")]
            EASYNVESTTITULOCV = 203,
            [Banco(Numero = "707", Descricao = "707 - Banco Daycoval S.A.")]
            BCODAYCOVAL = 204,
            [Banco(Numero = "288", Descricao = "288 - CAROL DTVM LTDA.")]
            CAROLDTVM = 205,
            [Banco(Numero = "101", Descricao = "101 - RENASCENCA DTVM LTDA")]
            RENASCENCADTVM = 206,
            [Banco(Numero = "487", Descricao = "487 - DEUTSCHE BANK S.A. BANCO ALEMAO")]
            DEUTSCHEBANKBCOALEMAO = 207,
            [Banco(Numero = "233", Descricao = "233 - Banco Cifra S.A.")]
            BANCOCIFRA = 208,
            [Banco(Numero = "177", Descricao = "177 - Guide")]
            GUIDE = 209,
            [Banco(Numero = "633", Descricao = "633 - Banco Rendimento S.A.")]
            BCORENDIMENTO = 210,
            [Banco(Numero = "218", Descricao = "218 - Banco BS2 S.A.")]
            BCOBS2 = 211,
            [Banco(Numero = "169", Descricao = "169 - Banco Olé Bonsucesso Consignado S.A.")]
            BCOOLEBONSUCESSOCONSIGNADO = 212,//BONSUCESSO CONSIGNADO S.A.
            [Banco(Numero = "293", Descricao = "293 - LASTRO RDV DTVM LTDA")]
            LASTRORDVDTVM = 213,
            [Banco(Numero = "285", Descricao = "285 - Frente CC Ltda.")]
            FRENTECC = 214,
            [Banco(Numero = "080", Descricao = "080 - B&T CC LTDA.")]
            BETCC = 215,
            [Banco(Numero = "753", Descricao = "753 - Novo Banco Continental S.A.")]
            NOVOBCOCONTINENTALBM = 216,
            [Banco(Numero = "222", Descricao = "222 - BANCO CRÉDIT AGRICOLE BR S.A.")]
            BCOCREDITAGRICOLEBR = 217,
            [Banco(Numero = "281", Descricao = "281 - CCR Coopavel")]
            CCRCOOPAVEL = 218,
            [Banco(Numero = "754", Descricao = "754 - Banco Sistema")]
            BANCOSISTEMA = 219,
            [Banco(Numero = "098", Descricao = "098 - Credialiança CCR")]
            CREDIALIANCACCR = 220,
            [Banco(Numero = "610", Descricao = "610 - Banco VR S.A.")]
            BCOVR = 221,
            [Banco(Numero = "712", Descricao = "712 - Banco Ourinvest S.A.")]
            BCOOURINVEST = 222,
            [Banco(Numero = "010", Descricao = "010 - CREDICOAMO")]
            CREDICOAMO = 223,
            [Banco(Numero = "283", Descricao = "283 - RB CAPITAL INVESTIMENTOS DTVM LTDA")]
            RBCAPITALINVESTIMENTOSDTVM = 224,
            /// <summary>
            /// Code "033" here and "353" on the next member both belong to Santander entries; the
            /// logo switch maps 8, 33, 351 and 353 to the same Santander image.
            /// </summary>
            [Banco(Numero = "033", Descricao = "033 - BANCO SANTANDER BRASIL S.A.")]
            BCONTANDERBRASIL = 225,
            [Banco(Numero = "353", Descricao = "353 - BANCO SANTANDER BRASIL S.A.")]
            SANTANDER = 226,
            [Banco(Numero = "217", Descricao = "217 - Banco John Deere S.A.")]
            BANCOJOHNDEERE = 227,
            [Banco(Numero = "041", Descricao = "041 - BANRISUL")]
            BCODOESTADODORS = 228,//BANRISUL
            [Banco(Numero = "117", Descricao = "117 - ADVANCED CC LTDA")]
            ADVANCEDCC = 229,
            [Banco(Numero = "654", Descricao = "654 - BANCO A.J. RENNER S.A.")]
            BCOAJRENNER = 230,
            [Banco(Numero = "212", Descricao = "212 - Banco Original S.A.")]
            BANCOORIGINAL = 231,
            [Banco(Numero = "289", Descricao = "289 - DECYSEO CC LTDA.")]
            DECYSEOCC = 232,
            [Banco(Numero = "118", Descricao = "118 - STANDARD CHARTERED BI S.A.")]
            STANDARTBI = 233,
            [Banco(Numero = "137", Descricao = "137 - MULTIMONEY CC LTDA")]
            MULTIMONEY = 234,
            [Banco(Numero = "172", Descricao = "172 - ALBATROSS CCV S.A.")]
            ALBATROSS = 235,
            [Banco(Numero = "204", Descricao = "204 - BANCO BRADESCO CARTOES S.A.")]
            BCOBRADESCOCARTOES = 236,
            [Banco(Numero = "364", Descricao = "364 - GERENCIANET PAGAMENTOS DO BRASIL")]
            GERENCIANET = 237,
            [Banco(Numero = "494", Descricao = "494 - BANCO REP ORIENTAL URUGUAY")]
            BCOORIENTALURUGUAY = 238,
            [Banco(Numero = "460", Descricao = "460 - UNAVANTI SOCIEDADE DE CREDITO DIRETO S/A")]
            UNAVANTI = 239,
            [Banco(Numero = "461", Descricao = "461 - ASAAS")]
            ASAAS = 240,
            [Banco(Numero = "151", Descricao = "151 - Nossa Caixa Nosso Banco")]
            Nossa_Caixa_Nosso_Banco = 241,
            /// <summary>
            /// Code 275 is also the code the logo switch maps to the Real image.
            /// </summary>
            [Banco(Numero = "275", Descricao = "275 - Banco Real S.A.")]
            Banco_Real_S_A = 242,
            // The members below name a bank or a bank's variant for which no code is known here.
            // Their Numero is their own name, so codes stay unique and no lookup by code returns
            // them.
            [Banco(Numero = "OpenBank", Descricao = "OpenBank")]
            OpenBank = 243,
            [Banco(Numero = "MinasCaixa", Descricao = "MinasCaixa")]
            MinasCaixa = 244,
            [Banco(Numero = "BUDGET", Descricao = "Budget")]
            BUDGET = 245,
            [Banco(Numero = "CFUI", Descricao = "CFUI")]
            CFUI = 246,
            [Banco(Numero = "104-SR-080", Descricao = "104 - Caixa Econômica Federal SR 080")]
            Caixa_Econ_mica_Federal_SR_080 = 247,
            [Banco(Numero = "104-SR-137", Descricao = "104 - Caixa Econômica Federal SR 137")]
            Caixa_Econ_mica_Federal_SR_137 = 248,
            [Banco(Numero = "341-SR-133", Descricao = "341 - Itaú SR 133")]
            Itau_SR_133 = 249,
            [Banco(Numero = "341-SR-211", Descricao = "341 - Itaú SR 211")]
            Itau_SR_211 = 250,
            [Banco(Numero = "033-SR-238", Descricao = "033 - Santander SR 238")]
            Sa_238 = 251,
            [Banco(Numero = "033-SR-239", Descricao = "033 - Santander SR 239")]
            Sa_239 = 252,
            [Banco(Numero = "136-SC-PR", Descricao = "136 - Unicred SC/PR")]
            Unicred_Sc_Pr = 253,
            [Banco(Numero = "341-OpenFinance", Descricao = "341 - Itaú Open Finance")]
            BancoItauOpenFinance = 254,
            [Banco(Numero = "SulCredi", Descricao = "SulCredi")]
            SulCredi = 255,
            [Banco(Numero = "CrediSystem", Descricao = "CrediSystem")]
            CrediSystem = 256,
            [Banco(Numero = "SicrediClassica", Descricao = "Sicredi Clássica")]
            SicrediClassica = 257,
            [Banco(Numero = "V8_SoftheBanker", Descricao = "V8 Softhe Banker")]
            V8_SoftheBanker = 258,
            [Banco(Numero = "PRIMAXIS", Descricao = "Primaxis")]
            PRIMAXIS = 259,
            // Banks the bank return reader (014 IntegracoesBancarias) names; only Cora's code is known.
            [Banco(Numero = "403", Descricao = "403 - Cora SCD S.A.")]
            Cora = 260,
            /// <summary>
            /// PegaNumeroBancoEnumerado returns Numero unchanged, so for members like this one
            /// callers get the text "Afubra", not a three-digit code.
            /// </summary>
            [Banco(Numero = "Afubra", Descricao = "Afubra")]
            Afubra = 261,
            [Banco(Numero = "Americanas", Descricao = "Americanas")]
            Americanas = 262,
            [Banco(Numero = "Inbank", Descricao = "Inbank")]
            Inbank = 263,
            [Banco(Numero = "Considera", Descricao = "Considera")]
            Considera = 264,
            [Banco(Numero = "CaixaAZComercial", Descricao = "Caixa AZ Comercial")]
            CaixaAZComercial = 265,
            [Banco(Numero = "BancoDoEstadoDoParanaSisbrHsbc", Descricao = "Banco do Estado do Paraná Sisbr HSBC")]
            BancoDoEstadoDoParanaSisbrHsbc = 266
        }
        #endregion

        #region Classes
        /// <summary>
        /// Attribute placed on each NumeroBanco member through named arguments; the helpers below
        /// read it back with GetCustomAttributes(typeof(Banco), true).
        /// </summary>
        public class Banco : System.Attribute
        {
            /// <summary>
            /// Either a three-digit, zero-padded code, written so it equals an integer formatted
            /// with "000" (1 becomes "001"), or a non-numeric key that no integer formats to.
            /// </summary>
            public String Numero { get; set; }
            /// <summary>
            /// Label returned by RetornaDescricaoBancoEnumerado; for numeric codes it begins with
            /// the padded code, as in "001 - Banco do Brasil S.A.".
            /// </summary>
            public String Descricao { get; set; }
        }
        #endregion

        #region Auxiliares
        /// <summary>
        /// Finds the enum member whose Banco.Numero equals the integer formatted as three digits:
        /// 41 becomes "041" and returns BCODOESTADODORS, whose enum value is 228. Codes of 1000 or
        /// more format to four or more digits and negative codes to text like "-001", so they match
        /// no member and give Indefinido. Each call scans all members by reflection; nothing is
        /// cached.
        /// </summary>
        public static NumeroBanco PegaCodigoBancoEnumerado(Int32 NumeroBanco)
        {
            // Public|Static keeps only the members, leaving out the instance field value__ that
            // every enum has. The attribute array is indexed at [0], so a member without a Banco
            // attribute makes this throw instead of being skipped. When several members could
            // match, the first one GetFields yields wins.
            var item = typeof(NumeroBanco).GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.GetField)
                .Where(f => ((Banco)f.GetCustomAttributes(typeof(Banco), true)[0]).Numero == NumeroBanco.ToString("000")).FirstOrDefault();

            // The members are static fields, so GetValue takes null and returns the boxed member,
            // which the cast unboxes.
            if (item != null)
                return (BancoHelper.NumeroBanco)item.GetValue(null);

            // An unmatched code returns the same member as code 0, so callers cannot tell "code 0"
            // from "unknown code" by the result.
            return BancoHelper.NumeroBanco.Indefinido;
        }

        /// <summary>
        /// Reverse of PegaCodigoBancoEnumerado: returns the Numero text of a member, such as "001"
        /// for BCODOBRASIL or "033-SR-238" for Sa_238. The argument must be a defined member:
        /// ToString on an undefined value like (NumeroBanco)999 gives "999", GetField then returns
        /// null and the chained call throws NullReferenceException.
        /// </summary>
        public static String PegaNumeroBancoEnumerado(NumeroBanco numeroBanco)
        {
            // ToString of a defined member is its name, which is also its field name.
            // FirstOrDefault with as yields null for a member without the attribute, so unlike the
            // other two helpers this one does not throw in that case.
            var item = typeof(NumeroBanco).GetField(numeroBanco.ToString()).GetCustomAttributes(typeof(Banco), true).FirstOrDefault() as Banco;
            // Returns null when the member carries no Banco attribute.
            return item?.Numero;
        }

        /// <summary>
        /// Uses the same three-digit match as PegaCodigoBancoEnumerado but returns the label: 104
        /// gives "104 - CAIXA ECONOMICA FEDERAL". An unmatched code gives an empty string, never
        /// null.
        /// </summary>
        public static String RetornaDescricaoBancoEnumerado(Int32 NumeroBanco)
        {
            // The Select keeps the whole attribute array of the first matching member, so item is
            // an object array or null; the Where clause has the same [0] rule as above.
            var item = typeof(NumeroBanco).GetFields(System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.GetField)
                .Where(f => ((Banco)f.GetCustomAttributes(typeof(Banco), true)[0]).Numero == NumeroBanco.ToString("000"))
                .Select(f => f.GetCustomAttributes(typeof(Banco), true))
                .FirstOrDefault();

            // Index 0 is the Banco attribute that the Where clause already matched on.
            if (item != null)
                return ((Banco)item[0]).Descricao;

            return String.Empty;
        }

        /// <summary>
        /// Computes a modulo-10 check digit: digits are read right to left with weights 2, 1, 2, 1,
        /// …, any product above 9 is replaced by the sum of its two digits, and the result is 10
        /// minus (sum mod 10), or 0 when the sum is a multiple of 10. The result is always 0 to 9.
        /// Null, empty or non-numeric input also returns 0, so a 0 result does not by itself mean
        /// the input was valid.
        /// </summary>
        public static int Calculo_DV10(string Numero)
        {
            // The weight starts at 2 so the rightmost digit is always doubled, whatever the
            // string's length.
            int Peso = 2;
            int Valor = 0, cnt = 0, Soma = 0, Digito = 0;
            double TestaNumero = 0;
            // double.TryParse returns false for null and the empty string, so both return 0 here
            // before Numero.Length is read.
            if (!double.TryParse(Numero, out TestaNumero))
                return 0;

            // Walks from the last character to the first, which is what ties the weight 2 to the
            // rightmost digit.
            for (cnt = Numero.Length - 1; cnt >= 0; cnt--)
            {
                // Each character is converted on its own and multiplied by the current weight.
                Valor = Evvavex.Util.ConversorHelper.Int(Numero.Substring(cnt, 1)) * Peso;
                // With single digits and weights of 1 or 2 the largest product is 18, so it has
                // exactly two digits; for 7 × 2 = 14 the value becomes 1 + 4 = 5.
                if (Valor > 9) Valor = Evvavex.Util.ConversorHelper.Int(Valor.ToString().Substring(0, 1)) + Evvavex.Util.ConversorHelper.Int(Valor.ToString().Substring(1, 1));
                Soma = Soma + Valor;
                // Alternates the weight after every digit: 2, 1, 2, 1, ….
                Peso = Peso == 2 ? 1 : 2;
            }

            // Example "1234": 4×2 = 8, 3×1 = 3, 2×2 = 4, 1×1 = 1, Soma = 16, Digito = 6, result 10
            // − 6 = 4. Example "7": 7×2 = 14 → 5, Soma = 5, result 5.
            Digito = Soma % 10;
            // A sum that is a multiple of 10 gives 0 instead of 10, which keeps the result a
            // single digit; "123" gives 6 + 2 + 2 = 10 and returns 0.
            if (Digito == 0)
                return 0;
            return 10 - Digito;
        }

        /// <summary>
        /// Replaces the separators /, | and \ with a hyphen and deletes brackets, parentheses,
        /// braces, quotes, backtick, #, &amp;, ;, &lt; and &gt;; letters, digits, spaces, accents
        /// and other punctuation such as . , - : stay. Example: "A/B (C)" becomes "A-B C".
        /// </summary>
        public static String RemoveCaracteresInvalidos(String texto)
        {
            // Null input gives an empty string, so callers never get null back.
            if (texto == null)
                return String.Empty;

            String retorno = String.Empty;

            // Each Replace makes a new string, one pass per character. The hyphen that replaces
            // separators is not in the removed set, so the order of the calls does not change the
            // result.
            retorno = texto.Replace("/", "-").
                Replace("|", "-").
                Replace("\\", "-").
                Replace("(", "").
                Replace("{", "").
                Replace("[", "").
                Replace(")", "").
                Replace("}", "").
                Replace("]", "").
                Replace("'", "").
                Replace("#", "").
                Replace("&", "").
                Replace(";", "").
                Replace("`", "").
                Replace("<", "").
                Replace(">", "").
                Replace("\"", "");

            return retorno;
        }

        /// <summary>
        /// Cleans first and then passes the cleaned text, start 0 and tamanho to
        /// TextoHelper.Substring, so the length limit counts only what is left after cleaning:
        /// "(ABCD)" is already "ABCD" when that call is made.
        /// </summary>
        public static String RemoveCaracteresInvalidos(String texto, Int32 tamanho)
        {
            return Evvavex.Util.TextoHelper.Substring(RemoveCaracteresInvalidos(texto), 0, tamanho);
        }
        #endregion

    }
}
