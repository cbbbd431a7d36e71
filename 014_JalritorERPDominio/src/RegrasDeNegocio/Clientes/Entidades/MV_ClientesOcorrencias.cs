// A customer occurrence as the rules record it.
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades
{
    public class MV_ClientesOcorrencias
    {
        /// <summary>
        /// Gravar does not copy Cod to the new row.
        /// </summary>
        public int Cod { get; set; }
        public int CodClientes { get; set; }
        /// <summary>
        /// Null makes RetornaOcorrencias list the occurrence for whichever company is asked.
        /// </summary>
        public int? CodEmpresas { get; set; }
        public DateTime Data { get; set; }
        public TipoOcorrencia TipoOcorrencia { get; set; }
        /// <summary>
        /// True hides the occurrence from RetornaOcorrencias.
        /// </summary>
        public bool Finalizado { get; set; }
        /// <summary>
        /// Gravar refuses a blank text.
        /// </summary>
        public string Texto { get; set; }
        public int CodUsuariosCriador { get; set; }
    }
}
