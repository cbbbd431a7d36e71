/*
 * Flat record of one stored file: its code, description, stored file name and icon text.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraosCPR.ContratoGraosCPRArquivos.Entidades
{
    public class MV_ContratosGraosCPRArquivos
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string Arquivo { get; set; }
        public string Icone { get; set; }
    }
}
