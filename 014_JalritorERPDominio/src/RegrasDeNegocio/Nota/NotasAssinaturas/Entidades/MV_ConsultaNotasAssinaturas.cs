/*
 * Read model of one signature row together with the signing user's name.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasAssinaturas.Entidades
{
    public class MV_ConsultaNotasAssinaturas
    {
        public int Cod { get; set; }
        public int CodNotas { get; set; }
        public bool Assinado { get; set; }
        public DateTime? DataAssinatura { get; set; }
        public int CodUsuarios { get; set; }
        public string Usuario { get; set; }
        public NotasAssinaturasDocumento Documento { get; set; }
        /// <summary>
        /// Empty unless a date and a positive user code are set. Otherwise it is dd/MM/yyyy HH:mm
        /// with the current culture's separators, then a dash and the user name.
        /// </summary>
        public string UsuarioDataAssinado
        {
            get
            {
                return DataAssinatura != null && CodUsuarios > 0 ? DataAssinatura.Value.ToString("dd/MM/yyyy HH:mm") + " - " + Usuario : "";
            }
        }
    }
}
