// Members of TAB_Clientes that the APIs (PDV, mobile, portal) read; the map leaves them to EF's
// conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Clientes
    {
        /// <summary>
        /// Nullable like the other flags here, so a reader has to decide how a null counts before
        /// filtering on it.
        /// </summary>
        public bool? Ativo { get; set; }
        public string NomeFantasia { get; set; }
        public string RG { get; set; }
        public string InscricaoEstadual { get; set; }
        public string Endereco { get; set; }
        public string EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string Bairro { get; set; }
        public string CEP { get; set; }
        public int? CodVendedores { get; set; }
        /// <summary>
        /// The four role flags are separate columns, so one register can be customer, supplier,
        /// employee and carrier at the same time.
        /// </summary>
        public bool? Cliente { get; set; }
        public bool? Fornecedor { get; set; }
        public bool? Funcionario { get; set; }
        public bool? Transportador { get; set; }
        /// <summary>
        /// An int rather than a bool, so it can hold more than two states; DataBloqueio records
        /// when a block was set.
        /// </summary>
        public int? Bloqueado { get; set; }
        public bool? BloquearAlteracaoTabelaPrecoAPP { get; set; }
        public string Contato { get; set; }
        public string CREA { get; set; }
        public string Renasem { get; set; }
        public DateTime? DataNascimento { get; set; }
        public DateTime? DataUltimaAlteracao { get; set; }
        public DateTime? DataCadastro { get; set; }
        public int? CodBancos { get; set; }
        public int? CodCondicoes { get; set; }
        public int? CodNaturezaOperacao { get; set; }
        /// <summary>
        /// Two separate optional price type keys, the second one marked Minimo.
        /// </summary>
        public int? CodProdutosPrecosTipos { get; set; }
        public int? CodProdutosPrecosTiposMinimo { get; set; }
        public int? FormasPagamento { get; set; }
        public int? CodClientesGrupoEconomico { get; set; }
        public int? CodClientesCanal { get; set; }
        public int? CodAtividades { get; set; }
        public DateTime? ValidadeLimiteCredito { get; set; }
        public int? TipoDiasToleranciaAtrasoTitulos { get; set; }
        /// <summary>
        /// A nullable enum from Jalritor.Util, which EF stores as the enum's underlying integer.
        /// </summary>
        public Jalritor.Util.ModalidadeDeFrete? TipoFrete { get; set; }
        public int? PrazoMaximo { get; set; }
    }
}
