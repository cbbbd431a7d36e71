/*
 * Holds one vehicle row as a plain entity. Its scalar columns cover registration, capacity, driver
 * and document-expiry data, and nullable integer keys point to the owning client, employee and
 * cost centres. Navigation properties link to those records and to the trips, fuelings and
 * postings that reference the vehicle. Apart from preparing empty collections in the constructor,
 * no logic runs.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    using Jalritor.ERP.Dominio.Repositorio.ModelFrota;
    
    public class TAB_ClientesVeiculos
    {
        /// <summary>
        /// Starts each collection as an empty HashSet, so code can add trips, fuelings or postings
        /// to a new vehicle without a null check; adding the same instance twice leaves one entry.
        /// </summary>
        public TAB_ClientesVeiculos()
        {
            this.frota_TAB_Viagens = new HashSet<frota_TAB_Viagens>();
            this.frota_TAB_VeiculosAbastecimentos = new HashSet<frota_TAB_VeiculosAbastecimentos>();
            this.frota_TAB_VeiculosLancamentos = new HashSet<frota_TAB_VeiculosLancamentos>();
        }
    
        /// <summary>
        /// Cod is the only property that cannot hold null, so readers of Ativo, capacities, years
        /// or dates must handle a missing value rather than assume false or zero.
        /// </summary>
        public int Cod { get; set; }
        public Nullable<bool> Ativo { get; set; }
        public Nullable<decimal> CapacidadeCarga { get; set; }
        public Nullable<decimal> Tara { get; set; }
        public Nullable<int> AnoFabricacao { get; set; }
        public Nullable<int> AnoModelo { get; set; }
        public Nullable<int> CodClientes { get; set; }
        public string Chassi { get; set; }
        public string Cor { get; set; }
        public string CPFMotorista { get; set; }
        public string DescricaoVeiculos { get; set; }
        public string Marca { get; set; }
        public string Modelo { get; set; }
        public string NomeMotorista { get; set; }
        public string NumeroSerie { get; set; }
        public string OBS { get; set; }
        public string Observacoes { get; set; }
        public string Placa { get; set; }
        public string Rastreador { get; set; }
        public string Renavam { get; set; }
        public string RNTC { get; set; }
        public string TipoCarroceria { get; set; }
        public string TipoRodado { get; set; }
        public string UF { get; set; }
        public Nullable<System.DateTime> DataVencimentoIPVA { get; set; }
        public Nullable<System.DateTime> DataValidadeTacografo { get; set; }
        public Nullable<decimal> CapacidadeTanque { get; set; }
        public Nullable<int> CodFuncionarios { get; set; }
        public Nullable<int> CodCentrosCusto { get; set; }
        public Nullable<int> CodSubCentrosCusto { get; set; }
        public Nullable<bool> IntegraViagemSofit { get; set; }
    
        /// <summary>
        /// The virtual modifier lets a lazy-loading proxy override these properties; each reference
        /// stays null until assigned or loaded.
        /// </summary>
        public virtual TAB_Clientes TAB_Clientes { get; set; }
        public virtual ICollection<frota_TAB_Viagens> frota_TAB_Viagens { get; set; }
        public virtual ICollection<frota_TAB_VeiculosAbastecimentos> frota_TAB_VeiculosAbastecimentos { get; set; }
        public virtual ICollection<frota_TAB_VeiculosLancamentos> frota_TAB_VeiculosLancamentos { get; set; }
        public virtual TAB_Funcionarios TAB_Funcionarios { get; set; }
        public virtual TAB_CentrosCusto TAB_CentrosCusto { get; set; }
        public virtual TAB_SubCentrosCusto TAB_SubCentrosCusto { get; set; }
    }
}
