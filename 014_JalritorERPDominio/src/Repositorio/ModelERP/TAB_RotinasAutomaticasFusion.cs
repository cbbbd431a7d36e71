/*
 * Holds one Fusion integration setup: login, password, company, expedition status, environment
 * type and a cron schedule. The two-argument Validar stores the validation type and context, runs
 * the inherited Validar(), and then writes an audit entry for this record. Include and update
 * check the fields and then look in the database for another setup with the same company and
 * expedition status. Cancel and delete add no rules.
 */
using System.Linq;
using Evvavex.Crontab;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Jalritor.Util.UI;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    
    public class TAB_RotinasAutomaticasFusion : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
            // The audit entry is written after Validar() returns and uses the inherited
            // auditoriaAcao. If the action is Excluiu, the text says "Excluiu", otherwise
            // "Gravou". For Cod 12 the text reads "Gravou Configuração de Integração Fusion [12]".
            new Auditoria(_db)
                .Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Configuração de Integração Fusion [{Cod.ToString()}]",
                    "ConfiguracaoIntegracaoFusion", Cod.ToString());
        }

        protected override void ValidarAoIncluir()
        {
            // The duplicate check runs even after a field rule has failed. One save can therefore
            // report both missing data and a duplicate.
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
            
        }

        /// <summary>
        /// For each text field, a missing value and an over-length value are separate branches, so
        /// at most one message is added per field. A login of 201 characters gets only the length
        /// message.
        /// </summary>
        private void ValidarCampos()
        {
            if (string.IsNullOrWhiteSpace(Login))
                _inconformidades.Add(new RegraInvalida("Login não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasFusion>(x => x.Login)));
            else if (Login.Length > 200)
                _inconformidades.Add(new RegraInvalida("Login não deve conter mais que 200 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasFusion>(x => x.Login)));

            if (string.IsNullOrWhiteSpace(Senha))
                _inconformidades.Add(new RegraInvalida("Senha não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasFusion>(x => x.Senha)));
            else if (Senha.Length > 200)
                _inconformidades.Add(new RegraInvalida("Senha não deve conter mais que 200 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasFusion>(x => x.Senha)));

            if (CodEmpresas == 0)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasFusion>(x => x.CodEmpresas)));

            if (CodExpedicaoStatus == 0)
                _inconformidades.Add(new RegraInvalida("Status da Expedição não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasFusion>(x => x.CodExpedicaoStatus)));

            // TipoAmbiente is an enum. Its zero value counts as "not chosen".
            if(TipoAmbiente == 0)
                _inconformidades.Add(new RegraInvalida("Tipo Ambiente não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasFusion>(x => x.TipoAmbiente)));

            // The else-if chain checks the cron expression in order: present, at most 100
            // characters, valid syntax. The syntax check runs only if the first two pass.
            if (string.IsNullOrWhiteSpace(ExpressaoCrontab))
                _inconformidades.Add(new RegraInvalida("Expressão Crontab não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasFusion>(x => x.ExpressaoCrontab)));
            else if (ExpressaoCrontab.Length > 100)
                _inconformidades.Add(new RegraInvalida("Expressão Crontab não deve conter mais que 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasFusion>(x => x.ExpressaoCrontab)));
            else if (!Evvavex.Crontab.ValidacoesHelper.ValidaExpressaoCron(ExpressaoCrontab))
                _inconformidades.Add(new RegraInvalida("Expressão Crontab inválida.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasFusion>(x => x.ExpressaoCrontab)));
        }

        /// <summary>
        /// Company plus expedition status must be unique. Example: row Cod 10 has company 5 and
        /// status 2. Saving Cod 11 with 5/2 adds the message. Saving Cod 10 again passes, because
        /// its own Cod is excluded.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            var queryDuplaintegracao = _db.TAB_RotinasAutomaticasFusion
                .Where(c => c.Cod != Cod && c.CodEmpresas == CodEmpresas && c.CodExpedicaoStatus == CodExpedicaoStatus)
                .Select(c => c.Cod);
            // Any() only asks whether a match exists. The message is attached to CodEmpresas.
            if (queryDuplaintegracao.Any()) 
                _inconformidades.Add(new RegraInvalida("Cadastrado já realizado para a empresa e o status da expedição informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasFusion>(x => x.CodEmpresas)));
        }

//Início campos da tabela TAB_RotinasAutomaticasFusion

        public int Cod { get; set; }
        public string Login { get; set; }
        public string Senha { get; set; }
        public string ExpressaoCrontab { get; set; }
        public int CodEmpresas { get; set; }
        public int CodExpedicaoStatus { get; set; }
        /// <summary>
        /// Only the zero value is rejected. Any other value of the enum passes.
        /// </summary>
        public RotinasAutomaticasFusionTipoAmbiente TipoAmbiente { get; set; }

//Fim campos da tabela TAB_RotinasAutomaticasFusion

//Início propriedades estrangeiras da tabela TAB_RotinasAutomaticasFusion
        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_ExpedicaoStatus TAB_ExpedicaoStatus { get; set; }
//Fim propriedades estrangeiras da tabela TAB_RotinasAutomaticasFusion
    }

}
