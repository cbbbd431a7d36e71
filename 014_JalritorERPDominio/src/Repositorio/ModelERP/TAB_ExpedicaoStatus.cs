namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// StatusPadraoFaturamento is nullable, so null is a third state apart from false.
    /// </summary>
    public class TAB_ExpedicaoStatus
    {
        public TAB_ExpedicaoStatus()
        {
            // Starts empty so automatic routines can be added without a null check.
            this.TAB_RotinasAutomaticasFusion = new HashSet<TAB_RotinasAutomaticasFusion>();
        }

        public int Cod { get; set; }

        public string Descricao { get; set; }

        /// <summary>
        /// Identifica se é um status padrão do faturamento
        /// </summary>
        public Nullable<bool> StatusPadraoFaturamento { get; set; }

        /// <summary>
        /// Identifica se o status bloqueie a atualização na expedição
        /// </summary>
        public bool BloquearAlteracaoExpedicao { get; set; }

        public virtual ICollection<TAB_RotinasAutomaticasFusion> TAB_RotinasAutomaticasFusion { get; set; }
    }
}
