/*
 * Holds one line item of a CAD_NFSe: description, quantity, amounts and municipal tax code, with
 * Nota pointing back to the invoice that AdicionarItemNota set. ValorServico is stored, not
 * computed from Quantidade and ValorUnitario. With no Equals override, removal from the invoice
 * matches by reference.
 */
using System;
using Jalritor.NFS_e.Util;

namespace Jalritor.NFS_e.Entidade
{
    public class CAD_NFSeItem : IEntidade
    {
        public virtual Int32 Id { get; set; }
        public virtual CAD_NFSe Nota { get; set; }
        public virtual string DescricaoItem { get; set; }
        public virtual decimal Quantidade { get; set; }
        public virtual decimal ValorUnitario { get; set; }
        public virtual decimal ValorServico { get; set; }
        public virtual decimal ValorDesconto { get; set; }
        public virtual decimal ValorIssqn { get; set; }
        public virtual decimal ValorIssqnRetido { get; set; }
        public virtual string ObservacoesNF { get; set; }
        public virtual string CodigoTributacaoMunicipio { get; set; }
     }
}
