/*
 * Entity Framework mapping that binds crm_TAB_AtividadesBibliotecaConteudo to table
 * TAB_AtividadesBibliotecaConteudo in schema crm.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesBibliotecaConteudoMap : EntityTypeConfiguration<crm_TAB_AtividadesBibliotecaConteudo>
    {
        public crm_TAB_AtividadesBibliotecaConteudoMap()
        {
            ToTable("TAB_AtividadesBibliotecaConteudo", "crm");
            // Cod is the key; the required link through CodBibliotecaConteudo is declared in
            // crm_TAB_BibliotecaConteudoMap.
            HasKey(s => s.Cod);
        }
    }
}
