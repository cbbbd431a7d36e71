/*
 * Request model that Newtonsoft.Json writes as the bank API's JSON: member names are the JSON
 * keys, and [JsonProperty] makes the internal members serializable. Boleto holds the whole body in
 * DadosCadastrais, which nests the objects for interest, fine, discounts, payment, payer and
 * beneficiary. AjustaCampos checks ranges in place before serialization. Nullable members left
 * null are dropped when the caller serializes with NullValueHandling.Ignore.
 */
using System;
using System.Collections.Generic;
using Newtonsoft.Json;
using Evvavex.Util;
using static Evvavex.Util.ConversorHelper;
using static Evvavex.Util.TextoHelper;

namespace Jalritor.Integracoes.Bancos.Caixa.Boleto.Model
{
    internal sealed class Boleto
    {
        [JsonProperty]
        internal DadosCadastrais dados_cadastrais { get; set; }
    }

    internal sealed class BeneficiarioFinal
    {
        [JsonProperty]
        internal PessoaFisica pessoa_fisica { get; set; }

        [JsonProperty]
        internal PessoaJuridica pessoa_juridica { get; set; }
    }

    /// <summary>
    /// Non-nullable numbers such as valor_iof, valor_pago and codigo_moeda are always serialized,
    /// even at zero. MontaBoleto leaves ficha_compensacao, recibo_pagador, tipo_boleto,
    /// data_hora_pagamento and situacao unset, so they stay null and are omitted.
    /// </summary>
    internal sealed class DadosCadastrais
    {
        
        [JsonProperty]
        internal long? cpf { get; set; }
        [JsonProperty]
        internal long? cnpj { get; set; }
        [JsonProperty]
        internal long nosso_numero { get; set; }
        [JsonProperty]
        internal string numero_documento { get; set; }
        [JsonProperty]
        internal string data_vencimento { get; set; }
        [JsonProperty]
        internal decimal valor { get; set; }
        [JsonProperty]
        internal int tipo_especie { get; set; }
        [JsonProperty]
        internal char flag_aceite { get; set; }
        [JsonProperty]
        internal string data_emissao { get; set; }
        [JsonProperty]
        internal JurosMora juros_mora { get; set; }
        [JsonProperty]
        internal decimal valor_abatimento { get; set; }
        [JsonProperty]
        internal PosVencimento pos_vencimento { get; set; }
        [JsonProperty]
        internal int codigo_moeda { get; set; }
        [JsonProperty]
        internal Pagador pagador { get; set; }
        [JsonProperty]
        internal BeneficiarioFinal beneficiario_final { get; set; }
        [JsonProperty]
        internal Multa multa { get; set; }
        [JsonProperty]
        internal List<Desconto> descontos { get; set; }
        [JsonProperty]
        internal double valor_iof { get; set; }
        [JsonProperty]
        internal string identificacao_empresa { get; set; }
        [JsonProperty]
        internal FichaCompensacao ficha_compensacao { get; set; }
        [JsonProperty]
        internal ReciboPagador recibo_pagador { get; set; }
        [JsonProperty]
        internal Pagamento pagamento { get; set; }
        [JsonProperty]
        internal string carteira { get; set; }
        [JsonProperty]
        internal string tipo_boleto { get; set; }
        [JsonProperty]
        internal double valor_pago { get; set; }
        [JsonProperty]
        internal string data_hora_pagamento { get; set; }
        [JsonProperty]
        internal string situacao { get; set; }

        
        /// <summary>
        /// Validates in place and throws a plain Exception at the first violation; MontaBoleto
        /// calls it once, after every field is filled.
        /// </summary>
        internal void AjustaCampos()
        {
            // Allows eleven digits at most. With a null cpf both lifted comparisons are false, so
            // it stays null.
            if (cpf > 99999999999)
                throw new Exception("Valor de CPF inválido.");
            
            // Zero is replaced by 1; a cnpj of 0 is likewise sent as 1.
            if (cpf == 0)
                cpf = 1;

            // Allows fourteen digits at most: 99999999999999 passes and 100000000000000 throws.
            if (cnpj > 99999999999999)
                throw new Exception("Valor de CNPJ inválido.");
            if (cnpj == 0)
                cnpj = 1;

            // The check is on text length, 1 to 11 characters: "12345678901" passes and "" throws.
            if (numero_documento.Length < 1 || numero_documento.Length > 11)
                throw new Exception("Número do documento deve ser de 1 a 99999999999.");

            // The bounds are inclusive; both valor and valor_abatimento accept 0 up to
            // 9999999999999.99.
            if (valor < 0 || valor > 9999999999999.99M)
                throw new Exception("O valor do boleto deve ser de no mínimo 0 e no máximo 9999999999999.99");
            if (valor_abatimento < 0 || valor_abatimento > 9999999999999.99M)
                throw new Exception("O valor do boleto deve ser de no mínimo 0 e no máximo 9999999999999.99");

            // After the checks, identificacao_empresa is passed through Substring with 0 and 25.
            identificacao_empresa = Substring(identificacao_empresa, 0, 25);
        }
    }

    internal sealed class Descontos
    {
        [JsonProperty]
        internal List<Desconto> desconto;
    }

    internal sealed class Desconto
    {
        [JsonProperty]
        internal string tipo { get; set; }
        
        [JsonProperty]
        internal string data { get; set; }
        
        /// <summary>
        /// Nullable, so an unset amount or percentage is omitted instead of being sent as 0.
        /// </summary>
        [JsonProperty]
        internal decimal? valor { get; set; }
        
        [JsonProperty]
        internal decimal? percentual { get; set; }
    }

    internal sealed class Endereco
    {
        [JsonProperty]
        internal string logradouro { get; set; }
        [JsonProperty]
        internal string bairro { get; set; }
        [JsonProperty]
        internal string cidade { get; set; }
        [JsonProperty]
        internal string uf { get; set; }

        /// <summary>
        /// An int keeps no leading zero, so a CEP that starts with 0 goes out with one digit fewer.
        /// </summary>
        [JsonProperty]
        internal int cep { get; set; }
    }

    internal sealed class FichaCompensacao
    {
        [JsonProperty]
        internal List<Mensagem> mensagem { get; set; }
    }
    
    internal sealed class JurosMora
    {
        [JsonProperty]
        internal string tipo { get; set; }
        
        [JsonProperty]
        internal string data { get; set; }
        
        [JsonProperty]
        internal decimal? valor { get; set; }
        
        [JsonProperty]
        internal decimal? percentual { get; set; }
    }

    internal sealed class Mensagem
    {
        [JsonProperty]
        internal string descricao { get; set; }
    }

    internal sealed class Multa
    {
        [JsonProperty]
        internal string data { get; set; }
        
        [JsonProperty]
        internal decimal? valor { get; set; }
        
        /// <summary>
        /// Non-nullable, so every serialized multa carries percentual.
        /// </summary>
        [JsonProperty]
        internal decimal percentual { get; set; }
    }

    internal sealed class Pagador
    {
        [JsonProperty]
        internal Endereco endereco { get; set; }
        
        /// <summary>
        /// RetornaPagador sets only one of these two; the null one is dropped from the JSON.
        /// </summary>
        [JsonProperty]
        internal PessoaFisica pessoa_fisica { get; set; } = null;

        [JsonProperty]
        internal PessoaJuridica pessoa_juridica { get; set; } = null;
    }
}
