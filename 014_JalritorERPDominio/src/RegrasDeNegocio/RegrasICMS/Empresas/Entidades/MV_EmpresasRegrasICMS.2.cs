/*
 * Holds one company linked to an ICMS rule, with an internal rule entity reference.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Empresas.Entidades
{
    public class MV_EmpresasRegrasICMS
    {
        public int Cod { get; set; }
        public int CodRegrasICMS { get; set; }
        public int CodEmpresas { get; set; }
        public string Descricao { get; set; }

        internal TAB_RegrasICMS TAB_RegrasICMS { get; set; }
    }
}
