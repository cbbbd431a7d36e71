/*
 * Represents one TAB_Funcionarios row as plain data: scalar properties for its own columns and
 * collection properties for rows of other types linked to it. The class does not load, save or
 * check any data. The constructor gives every collection property an empty HashSet, so a new
 * instance starts with no linked rows and no null collections. Every property has a public setter,
 * so callers can replace a collection, even with null, after construction.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    
    public class TAB_Funcionarios
    {
        /// <summary>
        /// Starting each collection as an empty HashSet lets callers add related rows to a new
        /// instance without a null check. A HashSet ignores adding the same object twice.
        /// </summary>
        public TAB_Funcionarios()
        {
            this.TAB_AgendamentoFeriasFuncionarios = new HashSet<TAB_AgendamentoFeriasFuncionarios>();
            this.TAB_ClientesVisitas = new HashSet<TAB_ClientesVisitas>();
            this.TAB_ClientesFuncionarios = new HashSet<TAB_ClientesFuncionarios>();
            this.TAB_Contratos = new HashSet<TAB_Contratos>();
            this.TAB_ECommerce = new HashSet<TAB_ECommerce>();
            this.TAB_Notas = new HashSet<TAB_Notas>();
            this.TAB_OrdensServicosNew = new HashSet<TAB_OrdensServicosNew>();
            this.TAB_OrdensServicosNewProdutos = new HashSet<TAB_OrdensServicosNewProdutos>();
            this.TAB_PedidosConfiguradorCopia = new HashSet<TAB_PedidosConfiguradorCopia>();
            this.TAB_PreVenda = new HashSet<TAB_PreVenda>();
            this.TAB_PreVendaDevolucao = new HashSet<TAB_PreVendaDevolucao>();
            this.TAB_ProvedoresContatos = new HashSet<TAB_ProvedoresContatos>();
            this.TAB_Usuarios = new HashSet<TAB_Usuarios>();
            this.TAB_UsuariosFuncionarios = new HashSet<TAB_UsuariosFuncionarios>();
            this.TAB_RequisicoesCompras = new HashSet<TAB_RequisicoesCompras>();
            this.TAB_RotinasAutomaticasLancamentoCte = new HashSet<TAB_RotinasAutomaticasLancamentoCte>();
            this.TAB_FuncionariosGerentesAuxiliares = new HashSet<TAB_FuncionariosGerentesAuxiliares>();
            // This gets its own HashSet rather than sharing the one created on the line above.
            // That keeps the two TAB_FuncionariosGerentesAuxiliares properties independent, so
            // adding a row to one does not add it to the other.
            this.TAB_FuncionariosGerentesAuxiliares_GerentesAuxiliares = new HashSet<TAB_FuncionariosGerentesAuxiliares>();
            this.TAB_ECommerceFuncionarios = new HashSet<TAB_ECommerceFuncionarios>();
            this.TAB_ClientesVeiculos = new HashSet<TAB_ClientesVeiculos>();
            // These two collections use element types from the ModelFrota and ModelRastreabilidade
            // namespaces. C# resolves those names by searching outward from the enclosing
            // namespace.
            this.frota_TAB_Viagens = new HashSet<ModelFrota.frota_TAB_Viagens>();
            this.rastreabilidade_TAB_VisitasTecnicas = new HashSet<ModelRastreabilidade.rastreabilidade_TAB_VisitasTecnicas>();
        }
    
        /// <summary>
        /// Cod is the only non-nullable number, so it holds 0 on a new instance until it is set.
        /// The other Cod-prefixed columns are Nullable&lt;int&gt; and stay null when unset.
        /// </summary>
        public int Cod { get; set; }
        public Nullable<int> CodFuncionarios { get; set; }
        public string CPF { get; set; }
        public Nullable<int> CodEmpresas { get; set; }
        public Nullable<int> CodSetores { get; set; }
        public string Descricao { get; set; }
        public string DescricaoReduzida { get; set; }
        /// <summary>
        /// Ativo has three states: true, false and null. A test such as x.Ativo == true treats null
        /// as not true, while x.Ativo.Value throws InvalidOperationException when the value is
        /// null.
        /// </summary>
        public Nullable<bool> Ativo { get; set; }
        public Nullable<int> CodCidades { get; set; }
        public Nullable<System.DateTime> DataNascimento { get; set; }
        /// <summary>
        /// Nothing in this class updates DataUltimaAlteracao, so changing other properties leaves
        /// it as it was.
        /// </summary>
        public Nullable<System.DateTime> DataUltimaAlteracao { get; set; }
        public Nullable<int> CodCentrosCusto { get; set; }
        public Nullable<int> CodSubCentrosCusto { get; set; }
        public Nullable<int> CodTipologia { get; set; }
        /// <summary>
        /// NaoRealizaVendas is a nullable byte, not a bool, so it can hold any value from 0 to 255
        /// or null. Code reading it must decide which values count as set.
        /// </summary>
        public Nullable<byte> NaoRealizaVendas { get; set; }
        public string Telefone { get; set; }
    
        /// <summary>
        /// These collection properties are virtual, so a derived class can override their getters
        /// and setters. Until a setter replaces one, each property returns the separate HashSet the
        /// constructor created for it.
        /// </summary>
        public virtual ICollection<TAB_AgendamentoFeriasFuncionarios> TAB_AgendamentoFeriasFuncionarios { get; set; }
        public virtual ICollection<TAB_ClientesFuncionarios> TAB_ClientesFuncionarios { get; set; }
        public virtual ICollection<TAB_ClientesVisitas> TAB_ClientesVisitas { get; set; }
        public virtual ICollection<TAB_Contratos> TAB_Contratos { get; set; }
        public virtual ICollection<TAB_ECommerce> TAB_ECommerce { get; set; }
        public virtual ICollection<TAB_Notas> TAB_Notas { get; set; }
        public virtual ICollection<TAB_OrdensServicosNew> TAB_OrdensServicosNew { get; set; }
        public virtual ICollection<TAB_OrdensServicosNewProdutos> TAB_OrdensServicosNewProdutos { get; set; }
        public virtual ICollection<TAB_PedidosConfiguradorCopia> TAB_PedidosConfiguradorCopia { get; set; }
        public virtual ICollection<TAB_PreVenda> TAB_PreVenda { get; set; }
        public virtual ICollection<TAB_PreVendaDevolucao> TAB_PreVendaDevolucao { get; set; }
        public virtual ICollection<TAB_ProvedoresContatos> TAB_ProvedoresContatos { get; set; }
        public virtual ICollection<TAB_Usuarios> TAB_Usuarios { get; set; }
        public virtual ICollection<TAB_UsuariosFuncionarios> TAB_UsuariosFuncionarios { get; set; }
        public virtual ICollection<TAB_RequisicoesCompras> TAB_RequisicoesCompras { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasLancamentoCte> TAB_RotinasAutomaticasLancamentoCte { get; set; }
        public virtual ICollection<ModelFrota.frota_TAB_Viagens> frota_TAB_Viagens { get; set; }
        public virtual ICollection<ModelRastreabilidade.rastreabilidade_TAB_VisitasTecnicas> rastreabilidade_TAB_VisitasTecnicas { get; set; }
        public virtual ICollection<TAB_FuncionariosGerentesAuxiliares> TAB_FuncionariosGerentesAuxiliares { get; set; }
        public virtual ICollection<TAB_FuncionariosGerentesAuxiliares> TAB_FuncionariosGerentesAuxiliares_GerentesAuxiliares { get; set; }
        public virtual ICollection<TAB_ECommerceFuncionarios> TAB_ECommerceFuncionarios { get; set; }
        public virtual ICollection<TAB_ClientesVeiculos> TAB_ClientesVeiculos { get; set; }
    }
}
