/*
 * Shapes one automatic-routine log entry for display, with RotinaDescricao derived on each read
 * from the Rotina value through EnumHelper.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs.Entidades
{
    public class MV_RotinasAutomaticasLog
    {
        public int Cod { get; set; }

        public RotinaRotinasAutomaticas Rotina { get; set; }
         
        public DateTime Data { get; set; }

        public string Descricao { get; set; }
        
        /// <summary>
        /// Has no setter, so query projections never set it.
        /// </summary>
        public string RotinaDescricao 
        {
            get { return EnumHelper.RetornaDescricaoDoEnumerado(Rotina, true); }
        }
    }
}
