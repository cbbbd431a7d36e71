/*
 * Maps client employees to TAB_ClientesFuncionarios with key Cod; unlike most maps here, the class
 * is public.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    public class TAB_ClientesFuncionariosMap : EntityTypeConfiguration<TAB_ClientesFuncionarios>
    {
        public TAB_ClientesFuncionariosMap()
        {
            this.ToTable("TAB_ClientesFuncionarios");
            // Primary Key
            this.HasKey(s => s.Cod);
        }
    }
}
