/*
 * Input for saving a delivery receipt: the file name, the bytes and the expedition code.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Canhotos.Entidades
{
    public class MV_ExpedicaoCanhoto
    {
        public string NomeArquivo { get; set; }
        public byte[] Arquivo { get; set; }
        public int CodExpedicao { get; set; }
        public int Cod { get; set; }
    }
}
