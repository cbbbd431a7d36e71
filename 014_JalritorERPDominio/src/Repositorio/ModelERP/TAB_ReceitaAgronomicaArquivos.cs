/*
 * Maps a file attached to an agronomic prescription. Its content is stored as a byte array in
 * Arquivo under the parent's CodReceitaAgronomica, and the relationship to the parent is
 * configured on the prescription side.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ReceitaAgronomicaArquivos
    {
        public TAB_ReceitaAgronomicaArquivos()
        {
        }

        public int Cod { get; set; }
        public int CodReceitaAgronomica { get; set; }
        public byte[] Arquivo { get; set; }

        public virtual TAB_ReceitaAgronomica TAB_ReceitaAgronomica { get; set; }
    }

    class TAB_ReceitaAgronomicaArquivosMap : EntityTypeConfiguration<TAB_ReceitaAgronomicaArquivos>
    {
        public TAB_ReceitaAgronomicaArquivosMap()
        {
            ToTable("TAB_ReceitaAgronomicaArquivos");
            HasKey(s => s.Cod);
        }
    }
}
