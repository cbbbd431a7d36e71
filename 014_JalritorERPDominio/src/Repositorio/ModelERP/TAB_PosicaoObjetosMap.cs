/*
 * Maps TAB_PosicaoObjetos to its same-named table with Cod as primary key; everything else follows
 * conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_PosicaoObjetosMap : EntityTypeConfiguration<TAB_PosicaoObjetos>
    {
        public TAB_PosicaoObjetosMap()
        {
            ToTable("TAB_PosicaoObjetos");
            HasKey(s => s.Cod);
        }
    }
}
