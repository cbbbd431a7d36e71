/*
 * Checks a FiltrosExtratos before a statement query and throws a RegraDeNegocioException at the
 * first broken rule, so later rules can rely on earlier ones. Each exception carries a message and
 * the FiltrosExtratos property names it concerns, taken through ReflectionHelper from lambda
 * expressions.
 */
using Evvavex.Util;
using static Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos.Entidades;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos
{
     public partial class ConsultaExtrato
    {
        /// <summary>
        /// Rules run in order: card conciliator set, both dates filled, then the 31-day limit. The
        /// method returns nothing when all pass.
        /// </summary>
        private void ValidaFiltros(FiltrosExtratos filtros)
        {
            #region Conciliadora é obrigatório

            // Nenhuma is the enum value that counts as no conciliator chosen.
            if (filtros.Conciliadora == ConciliadoraCartao.Nenhuma)
            {
                var mensagem = "Conciliadora não informada.";
                // The property name comes from a lambda rather than a string literal, so it
                // follows a renamed property.
                var atributosDeValidacao = new List<AttributeValidation>
                {
                    new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratos>(x => x.Conciliadora))
                };
                throw new RegraDeNegocioException(mensagem, atributosDeValidacao);
            }

            #endregion

            #region DataInicial e DataFinal são obrigatórios

            // DateTime.MinValue is the default of an unset DateTime, so either date left at its
            // default fails here. Both fields are flagged, whichever one is missing.
            if (filtros.DataInicial == DateTime.MinValue || filtros.DataFinal == DateTime.MinValue)
            {
                var mensagem = "É obrigatório informar o período.";
                var atributosDeValidacao = new List<AttributeValidation>
                {
                    new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratos>(x => x.DataInicial)),
                    new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratos>(x => x.DataFinal))
                };
                throw new RegraDeNegocioException(mensagem, atributosDeValidacao);
            }

            #endregion

            #region Período não pode ultrapassar 31 dias

            // Getnet is exempt from the limit. For other conciliators, a day difference of 32, as
            // for 1 to 2 of the next 31-day month, is rejected, while 31 passes.
            if (filtros.Conciliadora != ConciliadoraCartao.Getnet
                    && DateHelper.DateDiff(DateHelper.DateInterval.Day, filtros.DataInicial, filtros.DataFinal) > 31)
            {
                var mensagem = "Período não pode ultrapassar 31 dias.";
                var atributosDeValidacao = new List<AttributeValidation>
                {
                    new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratos>(x => x.DataInicial)),
                    new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<FiltrosExtratos>(x => x.DataFinal))
                };
                throw new RegraDeNegocioException(mensagem, atributosDeValidacao);
            }

            #endregion
        }
    }
}
