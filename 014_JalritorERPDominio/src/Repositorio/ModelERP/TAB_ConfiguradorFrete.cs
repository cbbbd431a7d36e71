/*
 * Validates freight-configuration rows. Each row pairs a value range (IntervaloInicialValor to
 * IntervaloFinalValor) with a freight amount, either for one company or for no company. On insert
 * and on update the same three steps run in order: a zero company id becomes null, the range's own
 * bounds are checked, and the range is compared with every other row of the same company. Ranges
 * that touch or overlap are rejected. Problems are not thrown; they are collected as RegraInvalida
 * entries in _inconformidades, each tied to a property name. Callers must go through the public
 * Validar so that _db is set before the overlap query reads it.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Jalritor.ERP.Dominio.RegrasDeNegocio;

    using Evvavex.Util;
    using Jalritor.Util;
    using Jalritor.Util.UI;

    using System.Collections.Generic;
    using System.Linq;

    /// <summary>
    /// Inherits the validation flow and the _tipoDeValidacao, _db and _inconformidades fields from
    /// EntidadeRN.
    /// </summary>
    public class TAB_ConfiguradorFrete : EntidadeRN, IEntidade
    {
        /// <summary>
        /// Stores the validation kind and the context before the parameterless Validar runs,
        /// because ValidarIntervaloValoresDuplicados queries _db and would have no context without
        /// it.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;
            Validar();
        }

        /// <summary>
        /// Field adjustment runs first, so CodEmpresas has already been normalized when the bound
        /// and overlap checks read it.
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
            ValidarRegistroDuplicado();
        }

        /// <summary>
        /// Cancel and delete run no checks, so a row's range never blocks its removal.
        /// </summary>
        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        /// <summary>
        /// A company id of 0 is stored as null, so "no company" has a single stored form. The
        /// overlap query also treats the two alike through its ?? 0 comparison.
        /// </summary>
        private void AjustarCampos()
        {
            if (this.CodEmpresas == 0)
                this.CodEmpresas = null;
        }

        /// <summary>
        /// Equal bounds pass, so 50 to 50 is a one-value range. Only a start above the end, such as
        /// 100 to 50, adds an inconformity, and it is attached to IntervaloFinalValor.
        /// </summary>
        private void ValidarCampos()
        {
            if (this.IntervaloInicialValor > this.IntervaloFinalValor)
                this._inconformidades.Add(new RegraInvalida("Intervalo Superior deve ser maior que o Intervalo Inferior.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConfiguradorFrete>(x => x.IntervaloFinalValor)));
        }

        private void ValidarRegistroDuplicado()
        {
            ValidarIntervaloValoresDuplicados();
        }

        /// <summary>
        /// Loads every other row of the same company into memory; rows with a null or zero company
        /// form one group. It then applies three checks in an if/else chain, so at most one overlap
        /// inconformity is added. Every comparison is inclusive, so ranges that only share an end
        /// point conflict. For example, with an existing 0–100, a new 100–200 is caught by the
        /// third check because the existing end 100 lies within 100–200.
        /// </summary>
        private void ValidarIntervaloValoresDuplicados()
        {
            // Excluding this.Cod keeps a row being updated from clashing with its own stored copy.
            List<TAB_ConfiguradorFrete> ConfiguradoesFreteByEmpresa = _db.TAB_ConfiguradorFrete
                                                                          .Where(x => x.Cod != this.Cod && (x.CodEmpresas ?? 0) == (CodEmpresas ?? 0))
                                                                          .ToList();

            // First case: the new range sits inside an existing one, e.g. a new 20–30 against an
            // existing 10–50.
            bool ConfiguradorDentroIntervaloValorInformado = ConfiguradoesFreteByEmpresa.Where(x => x.IntervaloInicialValor <= IntervaloInicialValor && x.IntervaloFinalValor >= IntervaloFinalValor).Any();
            if (ConfiguradorDentroIntervaloValorInformado)
            {
                this._inconformidades.Add(new RegraInvalida("Intervalo informado dentro do intervalo de valores de outro registro de mesma empresa.", 
                                                            ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConfiguradorFrete>(x => x.IntervaloInicialValor)));
            }
            else
            {
                // Second case: the new range covers an existing one completely, e.g. a new 0–100
                // against an existing 20–30.
                bool IntervaloInformadoAbrangeConfiguradoresFreteJaCadastrados = ConfiguradoesFreteByEmpresa.Where(x => x.IntervaloInicialValor >= IntervaloInicialValor && x.IntervaloFinalValor <= IntervaloFinalValor).Any();
                if (IntervaloInformadoAbrangeConfiguradoresFreteJaCadastrados)
                {
                    this._inconformidades.Add(new RegraInvalida("Intervalo informado abrange o intervalo de valores de outro registro de mesma empresa.",
                                                                ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConfiguradorFrete>(x => x.IntervaloFinalValor)));
                }
                else
                {
                    // Third case: partial overlap, where an existing start or end falls inside the
                    // new range. For example, a new 40–80 against an existing 10–50 is rejected
                    // because that row's end, 50, lies between 40 and 80.
                    bool ValoresInicialOuFinalInformadosAbrangemConfiguradoresFreteJaCadastrados = ConfiguradoesFreteByEmpresa.Where(x => (x.IntervaloInicialValor >= IntervaloInicialValor && 
                                                                                                                                          x.IntervaloInicialValor <= IntervaloFinalValor) ||
                                                                                                                                         (x.IntervaloFinalValor >= IntervaloInicialValor && 
                                                                                                                                          x.IntervaloFinalValor <= IntervaloFinalValor)).Any();
                    if (ValoresInicialOuFinalInformadosAbrangemConfiguradoresFreteJaCadastrados)
                        this._inconformidades.Add(new RegraInvalida("Intervalo inicial ou final informado dentro do intervalo de valores de outro registro de mesma empresa.",
                                                                    ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ConfiguradorFrete>(x => x.IntervaloFinalValor)));
                }
            }
        }

        public TAB_ConfiguradorFrete()
        {
        }

        public int Cod { get; set; }
        public decimal IntervaloInicialValor { get; set; }
        public decimal IntervaloFinalValor { get; set; }
        public decimal ValorFrete { get; set; }
        public int? CodEmpresas { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
    }
}
