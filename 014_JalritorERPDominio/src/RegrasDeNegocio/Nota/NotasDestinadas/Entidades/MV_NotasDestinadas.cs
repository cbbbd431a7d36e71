/*
 * Carries the input for GravarNotasDestinadas.Gravar, which copies each field onto a
 * TAB_NotasDestinadas row keyed by NFeID and CodEmpresas.
 */
using System;
using System.Web;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.NF_e;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasDestinadas.Entidades
{
    public class MV_NotasDestinadas
    {

        public int CodEmpresas { get; set; }
        public Int32 Numero { get; set; }
        public DateTime DataEmissao { get; set; }
        public decimal ValorTotal { get; set; }
        public string NFeID { get; set; }
        public string Emitente { get; set; }
        public string EmitenteCNPJ { get; set; }
        /// <summary>
        /// An enum here; Gravar reduces it to the stored string "C" or "N" and uses it to decide
        /// whether XMLNFe is kept.
        /// </summary>
        public Situacao_NFE Situacao { get; set; }
        public string XMLNFe { get; set; }
        public StatusDocumento StatusDocumento { get; set; }

        public MV_NotasDestinadas()
        {
        }
    }
}
