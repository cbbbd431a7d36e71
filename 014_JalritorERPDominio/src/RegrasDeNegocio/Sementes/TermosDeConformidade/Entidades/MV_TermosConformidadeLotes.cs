/*
 * View model for one lote line of a conformity term. It can reference its parent entity directly,
 * so a lote can be linked to a parent that has not been saved yet.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermosDeConformidade.Entidades
{
    public class MV_TermosConformidadeLotes
    {
        public int Cod { get; set; }
        public int CodSementesTermosConformidade { get; set; }
        public string Lote { get; set; }
        public TAB_SementesTermosConformidade TAB_SementesTermosConformidade { get; set; }
    }
}
