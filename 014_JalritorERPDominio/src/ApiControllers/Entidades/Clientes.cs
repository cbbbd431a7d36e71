/*
 * Holds the fields of a person or company record as settable properties with no logic, plus a Sexo
 * enum whose Description attributes give the display text for each value.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.Entidades
{
    public class Clientes
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string NomeFantasia { get; set; }
        public bool TipoPessoa { get; set; }
        public string CpfCnpj { get; set; }
        /// <summary>
        /// These four role flags are independent, so one record can be customer, supplier, employee
        /// and carrier at once, or none of them.
        /// </summary>
        public bool Cliente { get; set; }
        public bool Fornecedor { get; set; }
        public bool Funcionario { get; set; }
        public bool Transportador { get; set; }
        public string InscricaoEstadual { get; set; }
        public string InscricaoMunicipal { get; set; }
        public string Endereco { get; set; }
        public string EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string Bairro { get; set; }
        public int CodCidades { get; set; }
        public string CEP { get; set; }
        /// <summary>
        /// No initializer, so this stays null until a caller assigns a list.
        /// </summary>
        public List<Telefones> Telefones { get; set; }
        public string Email { get; set; }
        public int? OptantePeloSimples { get; set; }
        public bool? ContribuinteICMS { get; set; }
        public int? CodClientesAtividadeFiscal { get; set; }
        /// <summary>
        /// Not nullable: an unassigned Sexo holds 0, which is Masculino, not Não_Informado.
        /// </summary>
        public Sexo Sexo { get; set; }
        public bool Ativo { get; set; }
        public DateTime? DataNascimento { get; set; }
        public int? CodVendedores { get; set; }
        public decimal? Latitude { get; set; }
        public decimal? Longitude { get; set; }
        public int? CodAtividades { get; set; }
    }

    /// <summary>
    /// Values are explicit, so the stored numbers 0 to 2 stay fixed even if members are reordered.
    /// </summary>
    public enum Sexo
    {
        [System.ComponentModel.Description("Masculino")]
        Masculino = 0,
        [System.ComponentModel.Description("Feminino")]
        Feminino = 1,
        [System.ComponentModel.Description("Não Informado")]
        Não_Informado = 2,
    }
}
