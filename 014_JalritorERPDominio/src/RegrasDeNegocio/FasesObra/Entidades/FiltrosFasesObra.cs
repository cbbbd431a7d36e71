/*
 * Criteria for ConsultarFasesObra: a description fragment and a type.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FasesObra.Entidades
{
    public class FiltrosFasesObra
    {
        public string Descricao { get; set; }
        public Tipo Tipo { get; set; }
    }
}
