/*
 * Carries one note's signed flags for canhoto, duplicata and receituario.
 * GravarNotasAssinaturas.Gravar reads CodNotas and the three flags to write one row per document.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasAssinaturas.Entidades
{
    public class MV_Assinaturas
    {
        public int CodNotas { get; set; }
        public bool CanhotoAssinado { get; set; }
        public bool DuplicataAssinada { get; set; }
        public bool ReceituarioAssinado { get; set; }
        public string UsuarioDataCanhotoAssinado { get; set; }
        public string UsuarioDataDuplicataAssinada { get; set; }
        public string UsuarioDataReceituarioAssinado { get; set; }
    }
}
