/*
 * Holds one amount per company and month that is excluded from a PIS/COFINS contribution base for
 * cooperatives, and checks it before it is stored. Validar puts the validation kind and the
 * database context into inherited fields, hands control to EntidadeRN.Validar, and then writes an
 * audit line. The protected ValidarAo* overrides are the hooks of that base class. Insert runs the
 * field checks and then a database lookup for duplicates, update runs only the field checks, and
 * cancel and delete add nothing. Failures are not thrown here; each one is added as a
 * RegraInvalida to the inherited _inconformidades list, tagged with the property name.
 */
using System;
using System.Linq;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

using Evvavex.Util;

using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.ERP.Dominio.RegrasDeNegocio;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_EFDContribuicoesExclusaoBaseCooperativa : EntidadeRN, IEntidade
    {
        #region Campos

        /// <summary>
        /// Identity key assigned by the database; none of the checks in this class read or set it.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public int? CodEmpresasMatriz { get; set; }

        public TipoPISCOFINS Tipo { get; set; }

        public byte CodigoContribuicao { get; set; }

        /// <summary>
        /// Period held as a whole number; ValidarCampos expects exactly six digits with the month
        /// in the last two, such as 202403.
        /// </summary>
        public int AnoMes { get; set; }

        public decimal? ValorExclusaoGeral { get; set; }

        public decimal? ValorExclusaoEspecifico { get; set; }

        #endregion

        #region Validação

        /// <summary>
        /// _db is set before base.Validar so that any hook it runs, including the duplicate lookup,
        /// uses this call's context. The audit entry is written after base.Validar returns. It is
        /// labelled "Excluiu" only when the inherited auditoriaAcao is Auditoria.Acao.Excluiu and
        /// "Gravou" in every other case. A null CodEmpresasMatriz prints as empty text in the
        /// message.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            base.Validar();

            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} EFD Contribuiçoes Registro Exclusão Base Cooperativas [Cod.:{1} - Emp.:{2} - Ano Mês:{3} - Tipo:{4} - Cod.Contr.:{5}]", auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                                                                                                                                                                                                        Cod.ToString(),
                                                                                                                                                                                                        CodEmpresasMatriz.ToString(),
                                                                                                                                                                                                        AnoMes.ToString(),
                                                                                                                                                                                                        Tipo.ToString(),
                                                                                                                                                                                                        CodigoContribuicao.ToString()), "EFDContribuicoesExclusaoBaseCooperativa", Cod.ToString());
        }

        /// <summary>
        /// The field checks run first and the database lookup for an existing row with the same key
        /// runs last.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        /// <summary>
        /// Updates skip the duplicate lookup, so a changed key is not compared against other rows.
        /// </summary>
        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {


        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustaCampos()
        {
        }


        /// <summary>
        /// Every failing rule adds its own entry, so one bad value can produce several. For
        /// example, AnoMes 0 yields both "not informed" and "invalid", because "0" is one character
        /// long.
        /// </summary>
        private void ValidarCampos()
        {
            if (CodEmpresasMatriz.ConvertInt() == 0)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesExclusaoBaseCooperativa>(x => x.CodEmpresasMatriz)));
            
            if (AnoMes == 0)
                _inconformidades.Add(new RegraInvalida("Período(Ano Mês) não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesExclusaoBaseCooperativa>(x => x.AnoMes)));

            // Checks the length of the decimal text: 20240 has five digits and fails here, while
            // 202413 passes here and is caught by the month check.
            if (AnoMes.ToString().Length != 6)
                _inconformidades.Add(new RegraInvalida("Ano Mês inválido.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesExclusaoBaseCooperativa>(x => x.AnoMes)));

            // Runs only on six-digit values, so the helper always gets a string long enough to
            // read the two characters at position 4. For 202413 it reads 13, which is above 12,
            // and flags it.
            if ((AnoMes.ToString().Length == 6) && (TextoHelper.Substring(AnoMes.ToString(), 4, 2).ConvertInt() > 12))
                _inconformidades.Add(new RegraInvalida("Mês inválido.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesExclusaoBaseCooperativa>(x => x.AnoMes)));

            if (CodigoContribuicao == 0)
                _inconformidades.Add(new RegraInvalida("Código da contribuição não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesExclusaoBaseCooperativa>(x => x.CodigoContribuicao)));

            // Null and zero count the same. Geral null with Especifico 0 fails, and Geral 0 with
            // Especifico 150.00 passes. The single error is attached to ValorExclusaoGeral even
            // when both values are missing.
            if ((ValorExclusaoGeral ?? 0) == 0 && (ValorExclusaoEspecifico ?? 0) == 0)
                _inconformidades.Add(new RegraInvalida("Nemhum valor foi informado para exclusão da base de cálculo.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesExclusaoBaseCooperativa>(x => x.ValorExclusaoGeral)));

        }

        /// <summary>
        /// Skipped when AnoMes is not positive. The key is company, AnoMes, Tipo and
        /// CodigoContribuicao, and any existing row that matches it makes the insert invalid.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            if (AnoMes > 0)
                if (_db.TAB_EFDContribuicoesExclusaoBaseCooperativa.Where(x => x.CodEmpresasMatriz == CodEmpresasMatriz && x.AnoMes == AnoMes && x.Tipo == Tipo && x.CodigoContribuicao == CodigoContribuicao).Count() > 0)
                    _inconformidades.Add(new RegraInvalida("Já existe um lançamento para a mesma Empresa, período(Ano Mês) informado e Código de Contribuição!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesExclusaoBaseCooperativa>(x => x.AnoMes)));
        }

        #endregion
    }
}
