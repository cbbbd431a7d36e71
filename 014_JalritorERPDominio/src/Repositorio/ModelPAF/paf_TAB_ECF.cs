/*
 * Holds an ECF record and checks it before it is saved or deleted. The public Validar stores the
 * validation type and the DataBaseEntities context in inherited fields, runs the parameterless
 * Validar, and then writes an audit entry through Auditoria. Include and update share one
 * sequence: adjust fields, check required fields, then check for a duplicate serial number. Delete
 * only looks at linked Mapa Resumo rows. Each failed rule is appended to _inconformidades as a
 * RegraInvalida, usually naming the offending property.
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
    public class paf_TAB_ECF : EntidadeRN, IEntidade
    {
        /// <summary>
        /// _db must be set before Validar runs, because ValidarRegistroDuplicado queries it. The
        /// audit entry is written once Validar returns, whether or not rules were added. Its text
        /// reads "Excluiu" only when auditoriaAcao is Excluiu and "Gravou" for every other action.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            new Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria(_db).Gravar(
                auditoriaAcao, string.Format("{0} ECF. [{1}, {2}]", auditoriaAcao == Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", Cod.ToString(), Descricao), "ECF", Cod.ToString(), string.Empty, false);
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

        /// <summary>
        /// Deletion is refused while any Mapa Resumo points to this ECF. The notes, service orders,
        /// pre-sales and non-fiscal operations collections are not checked here.
        /// </summary>
        protected override void ValidarAoExcluir()
        {
            if (TAB_MapaResumos.Count() > 0)
                _inconformidades.Add(new RegraInvalida("Existem Mapas Resumos vinculados à este ECF. Não é possível excluir este ECF."));
               
        }

        private void AjustarCampos()
        {
        }

        private void ValidarCampos()
        {
            // A company counts as given when either the foreign key is non-zero or a TAB_Empresas
            // object is attached, so an ECF linked to an unsaved company with Cod 0 still passes;
            // the ECF version check below works the same way.
            if (CodEmpresas == 0 && TAB_Empresas == null)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_ECF>(x => x.CodEmpresas)));

            if (string.IsNullOrEmpty(NumeroSerie))
                _inconformidades.Add(new RegraInvalida("Número de Série não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_ECF>(x => x.NumeroSerie)));

            if (CodECFVersoes == 0 && TAB_ECFVersoes == null)
                _inconformidades.Add(new RegraInvalida("Versão do ECF não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_ECF>(x => x.CodECFVersoes)));
        }

        private void ValidarRegistroDuplicado()
        {
            // The row's own Cod is excluded so an update does not collide with itself: saving ECF
            // 5 with serial "A1" passes unless some other row, say Cod 7, already has "A1".
            var queryPAF_TAB_ECF = _db.paf_TAB_ECFs.Where(ecf => ecf.Cod != Cod && ecf.NumeroSerie.Equals(NumeroSerie));
            if (queryPAF_TAB_ECF.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida(string.Format("Número de Série '{0}' já cadastrado.", NumeroSerie), ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_ECF>(x => x.NumeroSerie)));
            }
        }

        public paf_TAB_ECF()
        {
            // Collections start as empty sets, so a new ECF has a Count() of 0 in ValidarAoExcluir
            // and children can be added without a null check.
            this.TAB_MapaResumos = new HashSet<paf_TAB_MapaResumo>();
            this.TAB_OperacoesNaoFiscais = new HashSet<paf_TAB_OperacoesNaoFiscais>();
            this.TAB_Notas = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Notas>();
            this.TAB_OrdensServicosNews = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_OrdensServicosNew>();
            this.TAB_PreVendas = new HashSet<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_PreVenda>();
        }

        public int Cod { get; set; }
        public Nullable<System.DateTime> DataCadastro { get; set; }
        public Nullable<System.DateTime> DataDesativacao { get; set; }
        public string Descricao { get; set; }
        public int CodEmpresas { get; set; }
        public Nullable<System.DateTime> DataInstalacaoSoftwareBasico { get; set; }
        public Nullable<System.TimeSpan> HoraInstalacaoSoftwareBasico { get; set; }
        public string NumeroSerie { get; set; }
        public int CodECFVersoes { get; set; }
        public bool IncideAcrescimoDescontoISS { get; set; }
        public Nullable<bool> MFDAdicional { get; set; }
        public Nullable<System.DateTime> DataFalhaEnvioArquivoEstoqueFisco { get; set; }
        public int NumeroECF { get; set; }
    
        public virtual paf_TAB_ECFVersoes TAB_ECFVersoes { get; set; }
        public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Empresas TAB_Empresas { get; set; }
        public virtual ICollection<paf_TAB_MapaResumo> TAB_MapaResumos { get; set; }
        public virtual ICollection<paf_TAB_OperacoesNaoFiscais> TAB_OperacoesNaoFiscais { get; set; }
        public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_Notas> TAB_Notas { get; set; }
        public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_OrdensServicosNew> TAB_OrdensServicosNews { get; set; }
        public virtual ICollection<Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_PreVenda> TAB_PreVendas { get; set; }
    }
}
