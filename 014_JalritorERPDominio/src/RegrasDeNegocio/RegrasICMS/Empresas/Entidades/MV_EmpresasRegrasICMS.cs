/*
 * View model carrying one company link of an ICMS rule. Cod is the key of the link row and
 * CodEmpresas is the key of the joined company.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Empresas.Entidades
{
    public class MV_EmpresasRegrasICMS
    {
        // Construtor
        public MV_EmpresasRegrasICMS() { }

        // Id
        public int Cod { get; set; }
        public int CodRegrasICMS { get; set; }
        public int CodEmpresas { get; set; }
        public string Descricao { get; set; }

        // Relacionamentos
        internal TAB_RegrasICMS TAB_RegrasICMS { get; set; }
    }
}
