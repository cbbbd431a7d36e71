/*
 * Input for saving one reference; Edit chooses between updating the row with code Cod and
 * inserting a new row.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ReferenciasContratosGraosCompraCPR.Entidades
{
    public class ContratosGraosReferenciasContratosGraosCPR
    {
        public Boolean Edit { get; set; }
        public int Cod { get; set; }
        public int? CodContratosGraos { get; set; }
        public int? CodContratosGraosCPR { get; set; }
    }
}
