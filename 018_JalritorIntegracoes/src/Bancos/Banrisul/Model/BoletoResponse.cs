/*
 * Describes a single title as a tree of plain property classes: a return string at the top, then a
 * Titulo holding identifiers, dates, amount, bar code and typeable line, with nested beneficiary,
 * payer, instruction, partial-payment and hybrid sections. No member has logic, so every value
 * stays exactly as it was assigned, and dates and amounts are kept as strings whose parsing or
 * formatting is left to the caller. The nested types are separate from the same-named ones in the
 * other response classes and cannot be swapped between them.
 */
namespace Jalritor.Integracoes.Bancos.Banrisul.Model
{
    public class BoletoResponse
    {
        public string retorno { get; set; }
        public Titulo titulo { get; set; }

        public class Abatimento
        {
            /// <summary>
            /// The amount is kept as text, not a number, so no rounding or culture-specific parsing
            /// happens in this class.
            /// </summary>
            public string valor { get; set; }
        }

        public class Beneficiario
        {
            public string codigo { get; set; }
            public string tipo_pessoa { get; set; }
            public string cpf_cnpj { get; set; }
            public string nome { get; set; }
            public string nome_fantasia { get; set; }
        }

        public class Desconto
        {
            /// <summary>
            /// This is a numeric code beside a string date and value; an unset code reads as 0,
            /// which cannot be told apart from an explicit zero.
            /// </summary>
            public int codigo { get; set; }
            public string data { get; set; }
            public string valor { get; set; }
        }

        /// <summary>
        /// Groups four string fields, situacao, txid, location and copia_cola, that are all null
        /// unless set.
        /// </summary>
        public class Hibrido
        {
            public string situacao { get; set; }
            public string txid { get; set; }
            public string location { get; set; }
            public string copia_cola { get; set; }
        }

        public class Instrucoes
        {
            public Juros juros { get; set; }
            public Multa multa { get; set; }
            public Desconto desconto { get; set; }
            public Abatimento abatimento { get; set; }
            public Protesto protesto { get; set; }
        }

        public class Juros
        {
            public int codigo { get; set; }
        }

        public class Multa
        {
            public int codigo { get; set; }
            public string data { get; set; }
            public string taxa { get; set; }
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

        public class PagParcial
        {
            public int autoriza { get; set; }
            public int codigo { get; set; }
        }

        public class Protesto
        {
            public int codigo { get; set; }
        }

        public class Titulo
        {
            public string nosso_numero { get; set; }
            public string seu_numero { get; set; }
            public string data_vencimento { get; set; }
            public string valor_nominal { get; set; }
            public string especie { get; set; }
            public string data_emissao { get; set; }
            public string id_titulo_empresa { get; set; }
            public string codigo_barras { get; set; }
            public string linha_digitavel { get; set; }
            public Beneficiario beneficiario { get; set; }
            public Pagador pagador { get; set; }
            public Instrucoes instrucoes { get; set; }
            public PagParcial pag_parcial { get; set; }
            public Hibrido hibrido { get; set; }
        }
    }
}
