/*
 * View model for one document message. It carries the editable fields and an Edit flag that tells
 * the save routine whether to update an existing row or insert a new one.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MensagensDocumentos.Entidades
{
    public class MV_MensagensDocumentos
    {
        public bool Edit { get; set; }

        /// <summary>
        /// Cod
        /// </summary>
        public int Cod { get; set; }

        /// <summary>
        /// Descricao
        /// </summary>
        public string Descricao { get; set; }

        /// <summary>
        /// CodigoGiaVA
        /// </summary>
        public string CodigoGiaVA { get; set; }

        /// <summary>
        /// CodigoGiaVB
        /// </summary>
        public string CodigoGiaVB { get; set; }

        /// <summary>
        /// Finalidade
        /// </summary>
        public MensagensDocumentosFinalidade Finalidade { get; set; }

        /// <summary>
        /// The purpose text is computed from the enum value through a helper on every read, so it
        /// always follows Finalidade and is never stored separately.
        /// </summary>
        public string FinalidadeDescricao => Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(this.Finalidade, true);
    }
}
