/*
 * Data holder for one company linked to a PisCofins rule; the internal rule entity lets this
 * assembly link an entity instead of a code.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Empresas.Entidades
{
    public class MV_EmpresasOperacaoRegrasPisCofins
    {
        public int Cod { get; set; }

        public int CodRegrasPisCofins { get; set; }

        public int CodEmpresas { get; set; }

        public string Descricao { get; set; }

        internal TAB_RegrasPisCofins TAB_RegrasPisCofins { get; set; }
    }
}
