/*
 * Holds one condition record: a description, an optional installment count, a day interval stored
 * as text, and optional interest, factor, surcharge and active values. The constructor starts the
 * three related-record collections as empty HashSets, so callers can add to them without a null
 * check.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    
    public partial class TAB_Condicoes
    {
        public TAB_Condicoes()
        {
            this.TAB_OrdensServicosNew = new HashSet<TAB_OrdensServicosNew>();
            this.TAB_CondicoesEmpresas = new HashSet<TAB_CondicoesEmpresas>();
            this.TAB_UsuariosCondicoes = new HashSet<TAB_UsuariosCondicoes>();
        }
    
        public int Cod { get; set; }
        public string Descricao { get; set; }
        /// <summary>
        /// Null here means no value was stored, which is distinct from zero installments.
        /// </summary>
        public Nullable<int> Parcelas { get; set; }
        public string IntervaloDias { get; set; }
        public Nullable<decimal> TaxaJuros { get; set; }
        public Nullable<decimal> JurosFator { get; set; }
        public Nullable<bool> Ativo { get; set; }
        public Nullable<decimal> Acrescimo { get; set; }
    
        public virtual ICollection<TAB_OrdensServicosNew> TAB_OrdensServicosNew { get; set; }
        public virtual ICollection<TAB_CondicoesEmpresas> TAB_CondicoesEmpresas { get; set; }
        public virtual ICollection<TAB_UsuariosCondicoes> TAB_UsuariosCondicoes { get; set; }
    }
}
