/*
 * Holds a PIS/COFINS withholding rule: two withholding rates and a note message. The rule is
 * scoped by an optional company, client, operation nature and NCM code, with virtual references to
 * the related company, client and operation nature.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RegrasPisCofinsRetencao
    {
        /// <summary>
        /// The database fills Cod when the record is inserted, not the caller.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public Nullable<int> CodEmpresas { get; set; }

        public Nullable<int> CodClientes { get; set; }

        public Nullable<int> CodNaturezaOperacao { get; set; }

        public string NCM { get; set; }

        public Nullable<decimal> AliquotaRetencaoPis { get; set; }

        public Nullable<decimal> AliquotaRetencaoCofins { get; set; }

        public string MensagemNF { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Clientes TAB_Clientes { get; set; }
        public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
    }
}
