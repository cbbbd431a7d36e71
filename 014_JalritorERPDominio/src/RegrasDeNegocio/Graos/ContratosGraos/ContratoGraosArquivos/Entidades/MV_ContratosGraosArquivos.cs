/*
 * Row shape for the contract file list: stored fields plus an icon filled after loading.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ContratoGraosArquivos.Entidades
{
    public class MV_ContratosGraosArquivos
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string Arquivo { get; set; }
        public string Icone { get; set; }
    }
}
