/*
 * Input to GravarNotasAssinaturas.Gravar. A positive Cod edits that row; otherwise a new row is
 * created for CodNotas and Documento.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasAssinaturas.Entidades
{
    public class MV_NotasAssinaturas
    {
        public int Cod { get; set; }
        public int CodNotas { get; set; }
        public bool Assinado { get; set; }
        public DateTime? DataAssinatura { get; set; }
        public NotasAssinaturasDocumento Documento { get; set; }
    }
}
