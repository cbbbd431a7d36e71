/*
 * Maps TAB_PedidosArquivos to the table of the same name with Cod as primary key; nothing else is
 * configured here.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_PedidosArquivosMap

    internal class TAB_PedidosArquivosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_PedidosArquivos>
    {
        public TAB_PedidosArquivosMap()
        {
            // Primary Key
            this.ToTable("TAB_PedidosArquivos");
            this.HasKey(s => s.Cod);
            
        }
    }

    #endregion

}
