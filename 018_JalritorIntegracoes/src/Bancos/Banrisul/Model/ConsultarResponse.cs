/*
 * Holds a query result shaped like the title response, plus status fields and a sacador section,
 * and adds one computed property. That property reads titulo.situacao_banrisul and turns its
 * single-letter code into the nested Situacao enum, so callers can branch on an enum instead of
 * comparing strings. Everything else is plain data with no validation.
 */
namespace Jalritor.Integracoes.Bancos.Banrisul.Model
{
    public class ConsultarResponse
    {
        public enum Situacao
        { 
            Aberto,
            Liquidado,
            Baixado,
            Devolvido,
            Desconhecido
        }

        public string retorno { get; set; }
        public Titulo titulo { get; set; }

        /// <summary>
        /// Read-only and recomputed on every get, so it reflects the current titulo; there is no
        /// backing field to keep in sync.
        /// </summary>
        public Situacao _situacao_banrisul
        {
            get
            {
                // The null-conditional access lets a missing titulo yield null, which matches no
                // case and falls to Desconhecido instead of throwing.
                switch (titulo?.situacao_banrisul)
                {
                    // Matching is exact and case-sensitive: "L" gives Liquidado, while "l" or " L"
                    // gives Desconhecido.
                    case "A":
                        return Situacao.Aberto;
                    case "L":
                        return Situacao.Liquidado;
                    case "B":
                        return Situacao.Baixado;
                    case "D":
                        return Situacao.Devolvido;
                    // Also catches any letter not listed above, so an unexpected code never causes
                    // an exception here.
                    default:
                        return Situacao.Desconhecido;
                }
            }
        }

        public class Beneficiario
        {
            public string codigo { get; set; }
            public string tipo_pessoa { get; set; }
            public string cpf_cnpj { get; set; }
            public string nome { get; set; }
            public string nome_fantasia { get; set; }
        }

        /// <summary>
        /// This Instrucoes only carries juros, unlike the fuller instruction set in the title
        /// response type.
        /// </summary>
        public class Instrucoes
        {
            public Juros juros { get; set; }
        }

        public class Juros
        {
            public int codigo { get; set; }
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

        public class Sacador
        {
            public string tipo_pessoa { get; set; }
            public string cpf_cnpj { get; set; }
            public string nome { get; set; }
            public string endereco { get; set; }
            public string cep { get; set; }
        }

        public class Titulo
        {
            public string nosso_numero { get; set; }
            public string seu_numero { get; set; }
            public string data_vencimento { get; set; }
            public string valor_nominal { get; set; }
            public string especie { get; set; }
            public string data_emissao { get; set; }
            public string codigo_barras { get; set; }
            public string linha_digitavel { get; set; }
            public string situacao_banrisul { get; set; }
            public string situacao_cip { get; set; }
            /// <summary>
            /// Unlike the string status fields around it, this status is an int and reads 0 when
            /// never set.
            /// </summary>
            public int situacao_pagamento { get; set; }
            public int carteira { get; set; }
            public Beneficiario beneficiario { get; set; }
            public Pagador pagador { get; set; }
            public Sacador sacador { get; set; }
            public Instrucoes instrucoes { get; set; }
            public PagParcial pag_parcial { get; set; }
        }
    }
}
