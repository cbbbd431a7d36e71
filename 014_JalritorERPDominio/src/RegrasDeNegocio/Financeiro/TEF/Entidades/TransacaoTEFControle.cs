/*
 * Lets a caller plug in the TEF operations as delegates: transacting, transacting for a note,
 * confirming, cancelling, deleting and an optional pair of note validations. Each delegate is null
 * until assigned, so invoking an unset one throws NullReferenceException; ValidacoesTEFNota is a
 * nullable tuple to check with HasValue.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.SenhasLiberacao.Entidades;
using System;
using System.Collections.Generic;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades
{
    public class TransacaoTEFControle
    {
        public Func<decimal, string, TransacaoTEFRetorno> Transacionar { get; set; }

        public Func<decimal, string, int?, TransacaoTEFRetorno> TransacionarNota { get; set; }

        public Action Confirmar { get; set; }

        public Func<int, UpdatePanel, bool, string> Cancelar { get; set; }

        public Action<int, bool> Excluir { get; set; }

        public (Func<string, bool, List<ProdutoLiberacao>, bool, bool, string>, Func<bool, bool, string>)? ValidacoesTEFNota { get; set; }
    }
}
