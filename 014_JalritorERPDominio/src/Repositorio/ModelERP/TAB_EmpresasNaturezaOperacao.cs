/*
 * Entity Framework 6 entity that pairs one company with one operation nature through two integer
 * key columns. The virtual navigation properties let the context load the related rows, lazily
 * through proxies when that is enabled.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.Spatial;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
#nullable enable

    public class TAB_EmpresasNaturezaOperacao
    {
        public TAB_EmpresasNaturezaOperacao()
        {
        }
        public int Cod { get; set; } // Cod (Primary key)
        public int CodEmpresas { get; set; } // CodEmpresas
        public int CodNaturezaOperacao { get; set; } // CodNaturezaOperacao
        // Foreign keys
        public virtual TAB_Empresas TAB_Empresas { get; set; } // FK_TAB_EmpresasNaturezaOperacao_TAB_Empresas
        public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; } // FK_TAB_EmpresasNaturezaOperacao_TAB_NaturezaOperacao
    }
}
