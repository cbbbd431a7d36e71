/*
 * Checks a card settlement statement entry before it is saved, then writes an audit entry. Validar
 * stores the validation type and database context and runs the inherited Validar(). The insert and
 * update hooks turn empty values into null, then check the required fields. Several rules are
 * relaxed or skipped depending on which conciliadora the entry belongs to. Failures are added to
 * the inherited inconformity list; nothing here throws.
 */
using static Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ConciliadorasCartoesExtratos : EntidadeRN, IEntidade
    {
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public TipoOperacao TipoOperacao { get; set; }
        public ConciliadoraCartao ConciliadoraCartao { get; set; }
        public string IDTransacaoCartao { get; set; }
        public string NSUCartao { get; set; }
        public string CNPJEmpresa { get; set; }
        public byte Parcela { get; set; }
        public byte TotalParcelas { get; set; }
        public decimal ValorBruto { get; set; }
        public decimal? ValorTaxa { get; set; }
        public decimal? ValorTaxaAntecipacao { get; set; }
        public decimal ValorLiquido { get; set; }
        public DateTime? DataVenda { get; set; }
        public DateTime? DataPagamento { get; set; }
        public bool ConciliacaoRealizada { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();

            // The audit text names the transaction ID and the conciliadora enum value. It starts
            // with "Excluiu" only for the Excluiu action, otherwise with "Gravou", and uses Cod as
            // the audit key.
            new RegrasDeNegocio.Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Extrato Cartão [ID: {IDTransacaoCartao} - Conciliadora: {ConciliadoraCartao}]", "Extrato Cartão", Cod.ToString(), "", false);
        }

        /// <summary>
        /// On insert the duplicate hook runs after the field checks. The update hook below runs
        /// only the first two steps.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
            AjustarCamposAoCancelar();
            ValidarCamposAoCancelar();
        }

        protected override void ValidarAoExcluir()
        {
        }

        #region Métodos

        private void AjustarCampos()
        {
            // A zero rate becomes null, so a rate of 0.00 and a missing rate are stored the same
            // way.
            if (ValorTaxa == 0)
                ValorTaxa = null;

            if (ValorTaxaAntecipacao == 0)
                ValorTaxaAntecipacao = null;

            if (String.IsNullOrWhiteSpace(CNPJEmpresa))
                CNPJEmpresa = null;

            // DateTime.MinValue is the default of an unset DateTime, and turning it into null lets
            // the sale-date check see a single missing value. DataPagamento has no such step, so
            // its check below tests for both MinValue and null.
            if (DataVenda == DateTime.MinValue)
                DataVenda = null;
        }

        private void AjustarCamposAoCancelar()
        {
        }

        private void ValidarCampos()
        {
            // The operation type may stay at Nenhum only for the one conciliadora excluded in this
            // condition. Every other conciliadora must set it.
            if (TipoOperacao == TipoOperacao.Nenhum && ConciliadoraCartao != Integracoes.ConciliadorasCartoes.Entidades.Enumerados.ConciliadoraCartao.Banrisul)
                _inconformidades.Add(new RegraInvalida("Tipo de Operação não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConciliadorasCartoesExtratos>(x => x.TipoOperacao)));

            // The Nenhuma value counts as no conciliadora and is always rejected.
            if (ConciliadoraCartao == Integracoes.ConciliadorasCartoes.Entidades.Enumerados.ConciliadoraCartao.Nenhuma)
                _inconformidades.Add(new RegraInvalida("Conciliadora não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConciliadorasCartoesExtratos>(x => x.ConciliadoraCartao)));

            // Length limits apply only to values that are not blank. Null or whitespace IDs pass,
            // and a 51-character ID fails.
            if (!String.IsNullOrWhiteSpace(IDTransacaoCartao) && IDTransacaoCartao.Length > 50)
                _inconformidades.Add(new RegraInvalida("Código Autorização deve ter no máximo 50 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConciliadorasCartoesExtratos>(x => x.IDTransacaoCartao)));

            if (!String.IsNullOrWhiteSpace(NSUCartao) && NSUCartao.Length > 50)
                _inconformidades.Add(new RegraInvalida("NSU deve ter no máximo 50 caracteres.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConciliadorasCartoesExtratos>(x => x.NSUCartao)));

            // Parcela must be at least 1 for every conciliadora. TotalParcelas may stay 0 for the
            // same conciliadora that is excused from the operation type. Installment 2 of 3
            // passes, and installment 0 always fails.
            if (Parcela == 0)
                _inconformidades.Add(new RegraInvalida("Parcela não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConciliadorasCartoesExtratos>(x => x.Parcela)));

            if (TotalParcelas == 0 && ConciliadoraCartao != Integracoes.ConciliadorasCartoes.Entidades.Enumerados.ConciliadoraCartao.Banrisul)
                _inconformidades.Add(new RegraInvalida("Total de parcelas não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConciliadorasCartoesExtratos>(x => x.TotalParcelas)));

            // For every conciliadora except the one named here, the gross value, net value and
            // payment date are required. For that one, all three may be empty.
            if (ConciliadoraCartao != Integracoes.ConciliadorasCartoes.Entidades.Enumerados.ConciliadoraCartao.Stone)
            {
                if (ValorBruto == 0)
                    _inconformidades.Add(new RegraInvalida("Valor bruto não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConciliadorasCartoesExtratos>(x => x.ValorBruto)));

                if (ValorLiquido == 0)
                    _inconformidades.Add(new RegraInvalida("Valor líquido não informado.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConciliadorasCartoesExtratos>(x => x.ValorLiquido)));

                if (DataPagamento == DateTime.MinValue || DataPagamento == null)
                    _inconformidades.Add(new RegraInvalida("Data de pagamento não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConciliadorasCartoesExtratos>(x => x.DataPagamento)));
            }

            // The sale date is required for every conciliadora except the one named here. Because
            // AjustarCampos already turned MinValue into null, the MinValue test only matters when
            // ValidarCampos runs without it.
            if (ConciliadoraCartao != Integracoes.ConciliadorasCartoes.Entidades.Enumerados.ConciliadoraCartao.Getnet)
            {
                if (DataVenda == DateTime.MinValue || DataVenda == null)
                    _inconformidades.Add(new RegraInvalida("Data da venda não informada.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConciliadorasCartoesExtratos>(x => x.DataVenda)));
            }
        }

        private void ValidarCamposAoCancelar()
        {
        }

        private void ValidarRegistroDuplicado()
        {
        }

        #endregion
    }
}
