/*
 * Holds one payment receipt of a non-fiscal operation, with its amount and payment form code.
 * Validar stores the validation type and context, runs the parameterless Validar and writes an
 * audit entry keyed by Cod. Include and update only require a parent operation, and delete adds no
 * rules.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    public class paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            new Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria(_db).Gravar(
                auditoriaAcao, string.Format("{0} Comprovante de Pagamento de Operação Não Fiscal. [{1}]", auditoriaAcao == Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", Cod.ToString()), "Operação Não Fiscal Comprovante Pagamento", Cod.ToString(), string.Empty, false);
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
        }

        private void AjustarCampos()
        {
           
        }
        
        private void ValidarCampos()
        {
            // The parent may be given by CodOperacaoNaoFiscal or by an attached
            // TAB_OperacoesNaoFiscais, so receipts added to a new operation with Cod 0 still pass.
            if (CodOperacaoNaoFiscal == 0 && TAB_OperacoesNaoFiscais == null)
                _inconformidades.Add(new RegraInvalida("Operação Não Fiscal não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos>(x => x.CodOperacaoNaoFiscal)));
        }
        
        public paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos() { }

        public int Cod { get; set; }
        public int CodOperacaoNaoFiscal { get; set; }
        /// <summary>
        /// Valor and FormaPagamento are not checked, so a zero amount or a form code of 0 is
        /// accepted.
        /// </summary>
        public decimal Valor { get; set; }
        public int FormaPagamento { get; set; }
    
        public virtual paf_TAB_OperacoesNaoFiscais TAB_OperacoesNaoFiscais { get; set; }
    }
}
