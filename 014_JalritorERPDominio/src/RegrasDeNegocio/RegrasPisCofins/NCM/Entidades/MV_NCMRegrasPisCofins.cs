/*
 * Carries one NCM entry of a rule. When the internal TAB_RegrasPisCofins is set,
 * GravarRegrasPisCofinsNCM uses it instead of CodRegrasPisCofins.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NCM.Entidades
{
    public class MV_NCMRegrasPisCofins
    {
        public int Cod { get; set; }
        public string NCM { get; set; }
        public int CodRegrasPisCofins { get; set; }

        internal TAB_RegrasPisCofins TAB_RegrasPisCofins { get; set; }
    }
}
