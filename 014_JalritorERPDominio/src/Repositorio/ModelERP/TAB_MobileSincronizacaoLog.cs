/*
 * Records the timing of a mobile sync step and checks it before it is saved. Validar(tipo, db)
 * stores its arguments in inherited state and then runs the inherited Validar(). The insert and
 * update overrides both follow the same order: turn empty dates into null, derive the elapsed
 * seconds, then add a RegraInvalida for each missing required field. Insert also stamps
 * DataCriacao first. The cancel and delete overrides add nothing.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity;

    using Jalritor.Util;
    using Jalritor.Util.UI;
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;

    public class TAB_MobileSincronizacaoLog : EntidadeRN, IEntidade
    {
        public TAB_MobileSincronizacaoLog()
        {
        }

        public int Cod { get; set; }
        public int CodUsuarios { get; set; }
        public string Entidade { get; set; }
        public MobileSincronizacaoLogOperacao Operacao { get; set; }
        public DateTime? DataInicioApi { get; set; }
        public DateTime? DataFimApi { get; set; }
        /// <summary>
        /// Seconds between DataInicioApi and DataFimApi; AjustarCampos recomputes it on every
        /// insert and update, so any value set by the caller is overwritten.
        /// </summary>
        public decimal TempoApi { get; set; }
        public DateTime? DataInicioGravar { get; set; }
        public DateTime? DataFimGravar { get; set; }
        public decimal TempoGravar { get; set; }
        /// <summary>
        /// Not derived here: AjustarCampos leaves it as the caller set it.
        /// </summary>
        public decimal TempoTotal { get; set; }
        public int? QuantidadeRegistros { get; set; }
        public string SincronizacaoID { get; set; }
        public DateTime DataCriacao { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        #region Métodos Validar

        protected override void ValidarAoIncluir()
        {
            #region Campos Automáticos

            // Stamped only on insert from the local clock, so updates keep the original creation
            // moment.
            DataCriacao = DateTime.Now;

            #endregion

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
            // A default DateTime (MinValue) counts as not informed and is stored as null, which
            // also makes the derived duration below come out as 0.
            if (DataInicioApi == DateTime.MinValue)
                DataInicioApi = null;

            if (DataFimApi == DateTime.MinValue)
                DataFimApi = null;

            if (DataInicioGravar == DateTime.MinValue)
                DataInicioGravar = null;

            if (DataFimGravar == DateTime.MinValue)
                DataFimGravar = null;

            // Runs after the null normalization. For example, start 10:00:00 and end 10:00:02.5
            // give TempoApi = 2.5, and an end earlier than the start gives a negative value.
            TempoApi = RetornaDiferencaSegundosDatas(DataInicioApi, DataFimApi);
            TempoGravar = RetornaDiferencaSegundosDatas(DataInicioGravar, DataFimGravar);
        }

        private void ValidarCampos()
        {
            if (String.IsNullOrWhiteSpace(Entidade))
                _inconformidades.Add(new RegraInvalida("Entidade não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MobileSincronizacaoLog>(x => x.Entidade)));

            // Either a key above zero or an attached TAB_Usuarios satisfies the rule, so a user
            // linked only through the navigation still passes.
            if (CodUsuarios <= 0 && TAB_Usuarios == null)
                _inconformidades.Add(new RegraInvalida("Usuário não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MobileSincronizacaoLog>(x => x.CodUsuarios)));

            // Zero is the enum's default value, so an Operacao that was never assigned fails here.
            if (Operacao == 0)
                _inconformidades.Add(new RegraInvalida("Operação não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_MobileSincronizacaoLog>(x => x.Operacao)));
        }

        private void ValidarRegistroDuplicado()
        {
        }

        private decimal RetornaDiferencaSegundosDatas(DateTime? dataInicial, DateTime? dataFinal)
        {
            // Missing either end yields 0 rather than an error.
            if (!dataInicial.HasValue || !dataFinal.HasValue)
                return 0;

            // TotalSeconds keeps the fraction of a second; the double is cast to decimal.
            return (decimal)(dataFinal - dataInicial).Value.TotalSeconds;
        }
        #endregion
    }
}
