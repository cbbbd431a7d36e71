/*
 * The shape of the slip registration request, with member names used as the JSON keys. The request
 * is an ambiente string and one titulo, which nests the payer, guarantor, partial-payment, hybrid
 * and instruction blocks. Amounts and dates are strings, so the code that fills them must format
 * them. Codes are ints, and prazo is the only nullable number.
 */
namespace Jalritor.Integracoes.Bancos.Banrisul.Model
{
    /// <summary>
    /// Slip registration request, as Boleto.Gerar fills it. It is sent with null members left
    /// out, so a block or a value that is never set is absent from the request.
    /// </summary>
    public class Boleto
    {
        /// <summary>
        /// Free string; the allowed values come from whatever fills the request.
        /// </summary>
        public string ambiente { get; set; }
        public Titulo titulo { get; set; }

        public class Titulo
        {
            public string nosso_numero { get; set; }
            public string seu_numero { get; set; }
            public string id_titulo_empresa { get; set; }
            public string data_emissao { get; set; }
            public string data_vencimento { get; set; }
            public string valor_nominal { get; set; }
            public string especie { get; set; }
            public Pagador pagador { get; set; }
            public Sacador sacador { get; set; }
            /// <summary>
            /// PagParcial.autoriza is an int while Hibrido.autoriza is a string, so one is
            /// serialized as a number and the other as text.
            /// </summary>
            public PagParcial pag_parcial { get; set; }
            public Hibrido hibrido { get; set; }
            public Instrucoes instrucoes { get; set; }
        }

        public class Pagador
        {
            public string tipo_pessoa { get; set; }
            public string cpf_cnpj { get; set; }
            public string nome { get; set; }
            public string endereco { get; set; }
            public string cep { get; set; }
            public string cidade { get; set; }
            public string uf { get; set; }
            public string aceite { get; set; }
        }

        /// <summary>
        /// The guarantor (sacador avalista).
        /// </summary>
        public class Sacador
        {
            /// <summary>
            /// Unlike the payer, the guarantor has no city, state or acceptance members.
            /// </summary>
            public string tipo_pessoa { get; set; }
            public string cpf_cnpj { get; set; }
            public string nome { get; set; }
            public string endereco { get; set; }
            public string cep { get; set; }
        }

        public class PagParcial
        {
            public int autoriza { get; set; }
            public int codigo { get; set; }
        }

        public class Hibrido
        {
            public string autoriza { get; set; }
        }

        public class Instrucoes
        {
            public Juros juros { get; set; }
            public Multa multa { get; set; }
            public Desconto desconto { get; set; }
            public Protesto protesto { get; set; }
            public Abatimento abatimento { get; set; }
        }

        public class Juros
        {
            /// <summary>
            /// Juros, Multa and Desconto share one shape: an int codigo plus data, valor and taxa
            /// as strings.
            /// </summary>
            public int codigo { get; set; }
            public string data { get; set; }
            public string valor { get; set; }
            public string taxa { get; set; }
        }

        public class Multa
        {
            public int codigo { get; set; }
            public string data { get; set; }
            public string valor { get; set; }
            public string taxa { get; set; }
        }

        public class Desconto
        {
            public int codigo { get; set; }
            public string data { get; set; }
            public string valor { get; set; }
            public string taxa { get; set; }
        }

        public class Protesto
        {
            public int codigo { get; set; }
            /// <summary>
            /// Nullable, so a protest code can be sent without a term, while every other int member
            /// here always has a value.
            /// </summary>
            public int? prazo { get; set; }
        }

        public class Abatimento
        {
            public string valor { get; set; }
        }
    }
}
