/*
 * Carries a file's raw bytes and the agronomic prescription they belong to.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ReceitaAgronomica.Entidades
{
    public class MV_Arquivos
    {
        public int CodReceitaAgronomica { get; set; }
        public byte[] Arquivo { get; set; }
    }
}
