/*
 * Holds a non-fiscal operation printed by an ECF, with its document type, end-of-printing date and
 * time, counters and payment receipts. Validar stores the validation type and context, runs the
 * parameterless Validar and writes an audit entry keyed by Cod. Include and update first turn zero
 * counters into null, then require an ECF and a document type. Delete is refused while payment
 * receipts are linked.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    public class paf_TAB_OperacoesNaoFiscais : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            new Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria(_db).Gravar(
                auditoriaAcao, string.Format("{0} Operação Não Fiscal. [{1}]", auditoriaAcao == Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", Cod.ToString()), "Operação Não Fiscal", Cod.ToString(), string.Empty, false);
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
            // Needs the collection created in the constructor; a new operation has a Count() of 0
            // and is not blocked.
            if (TAB_OperacoesNaoFiscaisComprovantesPagamentos.Count() > 0)
                _inconformidades.Add(new RegraInvalida("Existem Comprovantes de Pagamento vinculadas à esta Operação Não Fiscal. Não é possível excluir esta Operação Não Fiscal."));
        }

        private void AjustarCampos()
        {
            // AjustarCampos runs before ValidarCampos on include and update, so a counter given as
            // 0 is stored as null. For example, ContadorOrdemOperacao 0 becomes null, 15 stays 15,
            // and a null stays null.
            if (ContadorOrdemOperacao == 0) ContadorOrdemOperacao = null;
            if (ContadorGeralOperacaoNaoFiscal == 0) ContadorGeralOperacaoNaoFiscal = null;
            if (ContadorGeralRelatorioGerencial == 0) ContadorGeralRelatorioGerencial = null;
            if (ContadorComprovanteCreditoDebito == 0) ContadorComprovanteCreditoDebito = null;
        }
        
        private void ValidarCampos()
        {
            // Either the key or the attached object satisfies each check, so an operation tied to
            // a new ECF or document type that has no Cod yet still passes.
            if (CodECF == 0 && TAB_ECF == null)
                _inconformidades.Add(new RegraInvalida("ECF não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_OperacoesNaoFiscais>(x => x.CodECF)));

            if (CodECFTipoDocumento == 0 && TAB_ECFTiposDocumentos == null)
                _inconformidades.Add(new RegraInvalida("Tipo de Documento do ECF não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_OperacoesNaoFiscais>(x => x.CodECFTipoDocumento)));
        }

        public paf_TAB_OperacoesNaoFiscais()
        {
            this.TAB_OperacoesNaoFiscaisComprovantesPagamentos = new HashSet<paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos>();
        }

        public int Cod { get; set; }
        public int CodECF { get; set; }
        public int CodECFTipoDocumento { get; set; }
        /// <summary>
        /// DataFinalImpressao and HoraFinalImpressao are non-nullable and not checked, so unset
        /// values stay at their defaults.
        /// </summary>
        public System.DateTime DataFinalImpressao { get; set; }
        public System.TimeSpan HoraFinalImpressao { get; set; }
        public Nullable<int> ContadorOrdemOperacao { get; set; }
        public Nullable<int> ContadorGeralOperacaoNaoFiscal { get; set; }
        public Nullable<int> ContadorGeralRelatorioGerencial { get; set; }
        public Nullable<int> ContadorComprovanteCreditoDebito { get; set; }
    
        public virtual paf_TAB_ECF TAB_ECF { get; set; }
        public virtual paf_TAB_ECFTiposDocumentos TAB_ECFTiposDocumentos { get; set; }
        public virtual ICollection<paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos> TAB_OperacoesNaoFiscaisComprovantesPagamentos { get; set; }
    
    }
}
