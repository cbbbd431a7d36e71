/*
 * Plain classes that XmlSerializer turns into and out of the list file. Each property becomes a
 * child element of the same name, in declaration order. String properties left null are left out,
 * while value-type properties (numbers and enums) are always written. The root element takes the
 * class name, correioslog. Parcels and additional-service codes are written as repeated elements
 * with no wrapping element. No field is checked here, so lengths and formats are whatever the
 * caller puts in the strings.
 */
using System.Xml.Serialization;

// Layout of the pre-posting list (PLP) file the postal service takes, version 2.3: the sender,
// the list and each parcel with its addressee, national data, additional services and size.
namespace Jalritor.Integracoes.Sigep.Schemas
{
    [XmlRoot(IsNullable = false)]
    public class correioslog
    {
        /// <summary>
        /// An enum with a single member, so its default is already Postagem and the element always
        /// reads "Postagem".
        /// </summary>
        public tipo_arquivo tipo_arquivo { get; set; }
        /// <summary>
        /// XmlSerializer writes decimals with invariant formatting, so 2.3 becomes "2.3" whatever
        /// the machine's culture.
        /// </summary>
        public decimal versao_arquivo { get; set; }
        public plp plp { get; set; }
        public remetente remetente { get; set; }
        public string forma_pagamento { get; set; }
        /// <summary>
        /// Each parcel is its own objeto_postal element directly under the root; a null array
        /// writes none.
        /// </summary>
        [XmlElement("objeto_postal")]
        public objeto_postal[] objeto_postal { get; set; }
    }

    public enum tipo_arquivo
    {
        Postagem
    }

    public class plp
    {
        public string id_plp { get; set; }
        /// <summary>
        /// Money and size values here and in the parcel classes are strings written exactly as
        /// given, so the decimal separator and the number of digits are the caller's choice.
        /// </summary>
        public string valor_global { get; set; }
        public string mcu_unidade_postagem { get; set; }
        public string nome_unidade_postagem { get; set; }
        public string cartao_postagem { get; set; }
    }

    public class remetente
    {
        public string numero_contrato { get; set; }
        /// <summary>
        /// An sbyte holds only -128 to 127; being a value type, it is always written, as "0" when
        /// unset.
        /// </summary>
        public sbyte numero_diretoria { get; set; }
        public string codigo_administrativo { get; set; }
        public string nome_remetente { get; set; }
        public string logradouro_remetente { get; set; }
        public string numero_remetente { get; set; }
        public string complemento_remetente { get; set; }
        public string bairro_remetente { get; set; }
        public string cep_remetente { get; set; }
        public string cidade_remetente { get; set; }
        /// <summary>
        /// Enum member names are written as the text, so an unset state goes out as "AC", the first
        /// member; the addressee's state behaves the same way.
        /// </summary>
        public uf_remetente uf_remetente { get; set; }
        public string telefone_remetente { get; set; }
        public string fax_remetente { get; set; }
        public string email_remetente { get; set; }
        public string celular_remetente { get; set; }
        public string cpf_cnpj_remetente { get; set; }
        public string ciencia_conteudo_proibido { get; set; }
    }

    public enum uf_remetente
    {
        AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO
    }

    public enum uf_destinatario
    {
        AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO
    }

    public class objeto_postal
    {
        public string numero_etiqueta { get; set; }
        public string sscc { get; set; }
        public string codigo_objeto_cliente { get; set; }
        public string codigo_servico_postagem { get; set; }
        public string cubagem { get; set; }
        public string peso { get; set; }
        public string rt1 { get; set; }
        public string rt2 { get; set; }
        public string restricao_anac { get; set; }
        public destinatario destinatario { get; set; }
        public nacional nacional { get; set; }
        public servico_adicional servico_adicional { get; set; }
        public dimensao_objeto dimensao_objeto { get; set; }
        public string data_postagem_sara { get; set; }
        /// <summary>
        /// Always written, as "0" when the caller leaves it unset.
        /// </summary>
        public sbyte status_processamento { get; set; }
        public string numero_comprovante_postagem { get; set; }
        public string valor_cobrado { get; set; }
    }

    public class destinatario
    {
        public string nome_destinatario { get; set; }
        public string telefone_destinatario { get; set; }
        public string celular_destinatario { get; set; }
        public string email_destinatario { get; set; }
        public string logradouro_destinatario { get; set; }
        public string complemento_destinatario { get; set; }
        public string numero_end_destinatario { get; set; }
        public string cpf_cnpj_destinatario { get; set; }
    }

    public class nacional
    {
        public string bairro_destinatario { get; set; }
        public string cidade_destinatario { get; set; }
        public uf_destinatario uf_destinatario { get; set; }
        public string cep_destinatario { get; set; }
        public string codigo_usuario_postal { get; set; }
        public string centro_custo_cliente { get; set; }
        public string numero_nota_fiscal { get; set; }
        public string serie_nota_fiscal { get; set; }
        public string valor_nota_fiscal { get; set; }
        public string natureza_nota_fiscal { get; set; }
        public string descricao_objeto { get; set; }
        public string valor_a_cobrar { get; set; }
    }

    public class servico_adicional
    {
        /// <summary>
        /// Each code is a separate codigo_servico_adicional element inside servico_adicional, and
        /// an empty or null array writes none. Each value must fit a short, which tops out at
        /// 32767.
        /// </summary>
        [XmlElement("codigo_servico_adicional")]
        public short[] codigo_servico_adicional { get; set; }
        public string valor_declarado { get; set; }
    }

    public class dimensao_objeto
    {
        /// <summary>
        /// A value type, so it is always written, as "0" when unset; the dimension strings beside
        /// it are left out when null.
        /// </summary>
        public short tipo_objeto { get; set; }
        public string dimensao_altura { get; set; }
        public string dimensao_largura { get; set; }
        public string dimensao_comprimento { get; set; }
        public string dimensao_diametro { get; set; }
    }
}
