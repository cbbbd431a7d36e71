/*
 * Stores a Numero counter for a Modelo and Serie pair, optionally tied to a company through
 * CodEmpresas and the TAB_Empresas navigation.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_ConfiguradorNumeracoes
    {
        public int Cod { get; set; }
        public Nullable<int> CodEmpresas { get; set; }
        public Nullable<long> Numero { get; set; }
        public string Modelo { get; set; }
        public string Serie { get; set; }
    
        /// <summary>
        /// This is marked virtual, which lets Entity Framework proxies load it lazily when lazy
        /// loading is enabled.
        /// </summary>
        public virtual TAB_Empresas TAB_Empresas { get; set; }
    }
}
