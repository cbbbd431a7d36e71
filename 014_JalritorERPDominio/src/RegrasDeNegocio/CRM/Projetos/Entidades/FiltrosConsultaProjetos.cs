/*
 * Holds the search criteria for a project query: free text, codes for status, type, activity group
 * and responsible user, and a date range read according to TipoPeriodo.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades
{
    public class FiltrosConsultaProjetos
    {
        public string Pesquisa { get; set; }
        public Int32 CodProjetosStatus { get; set; }
        public Int32 CodProjetosTipos { get; set; }
        public Int32 CodAtividadesGrupos { get; set; }
        public Int32 CodUsuariosResponsavel { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public TipoPeriodo TipoPeriodo { get; set; }
    }
}
