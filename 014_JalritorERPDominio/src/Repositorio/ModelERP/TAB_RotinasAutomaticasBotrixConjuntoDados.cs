/*
 * Validates one data set of the Botrix configuration, made of a description, a data-set key and a
 * SQL query, and writes an audit entry under the ConfiguracaoBotrix module. Validar stores the
 * validation type and context, runs the inherited validation, then records the audit. Insert and
 * update run the same field checks, which collect every problem in _inconformidades instead of
 * stopping at the first. Cancel throws RegraDeNegocioException and delete passes without checks.
 * Each data set points to its TAB_RotinasAutomaticasBotrix through CodRotinasAutomaticasBotrix and
 * holds its own expression collection.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using Jalritor.Util.UI.Mensagens.Exception;
    using Evvavex.Util;

    public class TAB_RotinasAutomaticasBotrixConjuntoDados : EntidadeRN, IEntidade
    {
        public TAB_RotinasAutomaticasBotrixConjuntoDados()
        {
            // Starts the child expression collection empty, so it is never null on a new instance.
            this.TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao = new HashSet<TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao >();
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodRotinasAutomaticasBotrix { get; set; }
        public string Descricao { get; set; }
        public string ChaveConjuntoDados { get; set; }
        public string SQLConsulta { get; set; }
        /// <summary>
        /// ValidarCampos never checks DataIntegracao, so it may stay null.
        /// </summary>
        public Nullable<DateTime> DataIntegracao { get; set; }
        public virtual TAB_RotinasAutomaticasBotrix TAB_RotinasAutomaticasBotrix { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao> TAB_RotinasAutomaticasBotrixConjuntoDadosExpressao { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            new Auditoria(_db).Gravar(auditoriaAcao,
                $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Configuração do Botrix Conjunto de Dados [{this.Cod }]",
                "ConfiguracaoBotrix", this.Cod.ToString());
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
            throw new RegraDeNegocioException("Método cancelar não implementado.");
        }

        /// <summary>
        /// Delete adds no checks, unlike cancel, which throws.
        /// </summary>
        protected override void ValidarAoExcluir() { }

        private void ValidarCampos()
        {
            // The required checks trim first but the length checks do not. A Descricao of only
            // spaces fails as missing, and 101 characters that include trailing spaces fail the
            // length limit.
            if (string.IsNullOrEmpty(this.Descricao?.Trim()))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasBotrixConjuntoDados>(x => x.Descricao)));

            if (this.Descricao?.Length > 100)
                _inconformidades.Add(new RegraInvalida("Descrição não pode conter mais de 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasBotrixConjuntoDados>(x => x.Descricao)));

            if (string.IsNullOrEmpty(this.ChaveConjuntoDados?.Trim()))
                _inconformidades.Add(new RegraInvalida("Chave do conjunto de dados não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasBotrixConjuntoDados>(x => x.ChaveConjuntoDados)));

            // The key follows the same pattern with a 50-character limit. A null key gives only
            // the missing-key error, because the lifted comparison is false.
            if (this.ChaveConjuntoDados?.Length > 50)
                _inconformidades.Add(new RegraInvalida("Chave do conjunto de dados não pode conter mais de 50 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasBotrixConjuntoDados>(x => x.ChaveConjuntoDados)));

            if (string.IsNullOrEmpty(this.SQLConsulta?.Trim()))
                _inconformidades.Add(new RegraInvalida("SQL para consulta do conjunto de dados não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasBotrixConjuntoDados>(x => x.SQLConsulta)));

            // This runs whether or not the query was reported missing, and a null query is passed
            // as an empty string so the helper never receives null. A true result adds the error
            // that names Alter, Delete, Drop, Insert, Update and Truncate.
            if (ValidacoesHelper.ValidaOperacoesSQL(this.SQLConsulta ?? string.Empty, true))
            { _inconformidades.Add(new RegraInvalida("Não é permitido utilizar as palavras Alter, Delete, Drop, Insert, Update e Truncate na consulta SQL.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasBotrixConjuntoDados>(x => x.SQLConsulta))); }
        }
    }
}
