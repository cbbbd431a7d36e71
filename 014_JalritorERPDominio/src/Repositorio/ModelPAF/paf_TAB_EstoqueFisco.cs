/*
 * Holds one stock file record for the tax authority per company and reference date, with its send
 * status, receipt number and returned message. Validar stores the validation type and context,
 * runs the parameterless Validar and then writes an audit entry whose text includes the reference
 * date. Include and update check required fields and reject a second record for the same company
 * and date. Cancel and delete add no rules.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    public class paf_TAB_EstoqueFisco : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            // DataReferencia.ToString() uses the current culture's date format, so the audit text
            // depends on the machine's settings.
            new Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria(_db).Gravar(
                auditoriaAcao, string.Format("{0} Estoque Fisco [{1}, {2}]", auditoriaAcao == Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", Cod.ToString(), DataReferencia.ToString()), "Estoque Fisco", Cod.ToString(), string.Empty, false);
        }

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
            ValidarRegistroDuplicado();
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
            if (CodEmpresas == 0 && TAB_Empresas == null)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_EstoqueFisco>(x => x.CodEmpresas)));

            var dataReferencia = DataReferencia;
            // DataReferencia is a non-nullable DateTime, so an unset value arrives as
            // default(DateTime), 01/01/0001, and that value is what counts as missing.
            if (dataReferencia == default(DateTime))
                _inconformidades.Add(new RegraInvalida("Data de referência não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_EstoqueFisco>(x => x.DataReferencia)));

            if (string.IsNullOrEmpty(NomeArquivoEstoque))
                _inconformidades.Add(new RegraInvalida("Nome do arquivo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_EstoqueFisco>(x => x.NomeArquivoEstoque)));
            
            if (StatusEnvio == StatusEnvioEstoqueFisco.Todos)
                _inconformidades.Add(new RegraInvalida("Status não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_EstoqueFisco>(x => x.StatusEnvio)));
        }

        private void ValidarRegistroDuplicado()
        {
            // A duplicate is another row (different Cod) with the same CodEmpresas and an equal
            // DataReferencia, time part included. For example, two records for company 3 dated the
            // same day at midnight clash, while one for company 4 does not.
            var queryPAF_TAB_Sequencias = _db.paf_TAB_EstoqueFisco.Where(est => est.Cod != Cod && est.CodEmpresas == CodEmpresas && est.DataReferencia.Equals(DataReferencia));
            if (queryPAF_TAB_Sequencias.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(string.Format("O Estoque da data de referência '{0}' já cadastrado.", DataReferencia), ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_EstoqueFisco>(x => x.DataReferencia)));
            }
        }

        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public System.DateTime DataReferencia { get; set; }
        public Nullable<System.DateTime> DataEnvioFisco { get; set; }
        public string NomeArquivoEstoque { get; set; }
        public string NumeroRecibo { get; set; }
        public StatusEnvioEstoqueFisco StatusEnvio { get; set; }
        public string ArquivoBlocoXEstoque { get; set; }
        public string MensagemRetorno { get; set; }

        public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Empresas TAB_Empresas { get; set; }
    }
}
