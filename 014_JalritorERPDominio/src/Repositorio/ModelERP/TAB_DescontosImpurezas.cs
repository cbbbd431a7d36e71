/*
 * Validates a grain impurity discount table record before it is included, updated or deleted, and
 * maps its columns and its links to crop types, weight ranges and romaneios. The public Validar
 * stores the validation mode and database context in inherited fields and then runs the inherited
 * Validar, whose per-operation overrides below add RegraInvalida entries to _inconformidades
 * instead of throwing. Include and update run the same field and duplicate checks, delete only
 * looks for dependent rows, and cancel checks nothing.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.Enumerados;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Data.Entity.Infrastructure;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_DescontosImpurezas : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            // _db must be set before Validar runs, because the duplicate and delete checks query
            // through it.
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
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

        /// <summary>
        /// Blocks deletion while any weight-range row or any romaneio points at this Cod, through
        /// either the impurity link or the ardido link. For Cod 5, a single weight-range row with
        /// CodDescontoImpureza 5 is enough to add the error. Both queries run without tracking and
        /// are joined so that a single Any settles the question.
        /// </summary>
        protected override void ValidarAoExcluir()
        {
            IQueryable<int> descontosImpurezas =
                _db.TAB_DescontosImpurezasFaixaPesos
                   .AsNoTracking()
                   .Where(di => di.CodDescontoImpureza == Cod)
                   .Select(di => di.Cod);

            IQueryable<int> romaneios =
                _db.TAB_Romaneios
                   .AsNoTracking()
                   .Where(di => di.CodDescontoImpurezaImpurezas == Cod || di.CodDescontoImpurezaArdido == Cod)
                   .Select(di => di.Cod);

            if (descontosImpurezas.Concat(romaneios).Distinct().Any())
            {
                _inconformidades.Add(new RegraInvalida("Não é possível excluir, pois existem descontos de impurezas/romaneios vinculados a esta tabela de descontos.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_DescontosImpurezas>(x => x.Cod)));
            }
        }

        private void ValidarCampos()
        {
            if (string.IsNullOrWhiteSpace(Descricao)) _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_DescontosImpurezas>(x => x.Descricao)));
            // A null description skips this test and is already reported above, while a
            // description of 201 spaces gets both messages.
            if (Descricao != null && Descricao.Length > 200) _inconformidades.Add(new RegraInvalida("Descrição deve conter até 200 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_DescontosImpurezas>(x => x.Descricao)));

            if (TipoImpureza == TipoImpureza.NaoDefinido) _inconformidades.Add(new RegraInvalida("Tipo impureza não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_DescontosImpurezas>(x => x.TipoImpureza)));
            if (CodCulturasTipos <= 0) _inconformidades.Add(new RegraInvalida("Cultura não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_DescontosImpurezas>(x => x.CodCulturasTipos)));
        }

        /// <summary>
        /// A record counts as repeated when another row with a different Cod has the same
        /// description, impurity type and crop type. Leaving out its own Cod lets an update keep
        /// its current values.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            IQueryable<TAB_DescontosImpurezas> itensRepetidos =
                _db.TAB_DescontosImpurezas
                    .AsNoTracking()
                    .Where(tci => tci.Cod != Cod
                              && tci.Descricao.Equals(Descricao)
                              && tci.TipoImpureza == TipoImpureza
                              && tci.CodCulturasTipos == CodCulturasTipos);

            if (itensRepetidos.Any())
            {
                _inconformidades.Add(new RegraInvalida("Desconto Impureza já cadastrada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_DescontosImpurezas>(x => x.Cod)));
            }
        }

        public TAB_DescontosImpurezas()
        {
            // Only TAB_Romaneios starts as an empty set; the other collection properties stay null
            // until assigned.
            this.TAB_Romaneios = new HashSet<TAB_Romaneios>();
        }

        public int Cod { get; set; }

        public string Descricao { get; set; }

        public TipoImpureza TipoImpureza { get; set; }

        public int CodCulturasTipos { get; set; }

        public virtual TAB_CulturasTipos TAB_CulturasTipos { get; set; }

        public virtual ICollection<TAB_DescontosImpurezasFaixaPesos> TAB_DescontosImpurezasFaixaPesos { get; set; }

        public virtual ICollection<TAB_Romaneios> TAB_Romaneios { get; set; }
        public virtual ICollection<TAB_Romaneios> TAB_Romaneios1 { get; set; }
    }

}
