/*
 * Holds one payroll-based PIS record per company and month: payroll total, base exclusions,
 * calculation base, PIS rate and contribution amount. It checks only the company and the period
 * before storage. Validar stores the validation kind and the database context in inherited fields,
 * runs EntidadeRN.Validar, and then writes an audit line with the key, company and period. Insert
 * adds a duplicate lookup on company and month, update repeats only the field rules, and cancel
 * and delete add nothing. None of the decimal amounts are checked or derived here; they are stored
 * as given.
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
    public class TAB_EFDContribuicoesM350 : EntidadeRN, IEntidade
    {
        #region Campos

        /// <summary>
        /// Identity key assigned by the database.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public int? CodEmpresasMatriz { get; set; }
     
        /// <summary>
        /// Six-digit period number with the month last, such as 202403; it is one half of the
        /// uniqueness key.
        /// </summary>
        public int AnoMes { get; set; }
        public decimal? ValorTotalFolhaSalario { get; set; }
        public decimal? ValorTotalExclusaoBaseCalculo { get; set; }
        public decimal? ValorTotalBaseCalculo { get; set; }
        public decimal? AliquotaPIS { get; set; }
        public decimal? ValorTotalContribuicaoFolhaSalario { get; set; }

        #endregion

        #region Validação

        /// <summary>
        /// _db must be set before base.Validar so that the duplicate query has a context. The audit
        /// entry follows base.Validar and is labelled "Excluiu" only for Auditoria.Acao.Excluiu,
        /// otherwise "Gravou". This message has no Tipo, unlike those of the other EFD entities.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            base.Validar();

            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} EFD Contribuiçoes Registro Folha Salario M350 [Cod.:{1} - Emp.:{2} Ano Mês:{3}]", auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                                                                                                                                                                                                        Cod.ToString(),
                                                                                                                                                                                                        CodEmpresasMatriz.ToString(),
                                                                                                                                                                                                        AnoMes.ToString()), "EFDContribuicoesM350", Cod.ToString());
        }

        /// <summary>
        /// Field rules come first, then the database check for another record with the same company
        /// and month.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        /// <summary>
        /// Updates do not repeat the duplicate lookup.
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
        /// Only the company and AnoMes are checked. AnoMes 0 gives two messages, because "0" also
        /// fails the six-digit rule.
        /// </summary>
        private void ValidarCampos()
        {

            if (CodEmpresasMatriz.ConvertInt() == 0)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.CodEmpresasMatriz)));

            if (AnoMes == 0)
                _inconformidades.Add(new RegraInvalida("Período(Ano Mês) não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.AnoMes)));

            if (AnoMes.ToString().Length != 6)
                _inconformidades.Add(new RegraInvalida("Ano Mês inválido!!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.AnoMes)));

            // Runs only after the length is known to be six. For 202413 it reads 13 and flags the
            // month.
            if ((AnoMes.ToString().Length == 6) && (TextoHelper.Substring(AnoMes.ToString(), 4, 2).ConvertInt() > 12))
                _inconformidades.Add(new RegraInvalida("Mês inválido!!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.AnoMes)));

        }

        /// <summary>
        /// Skipped when AnoMes is not positive. The key is only company and AnoMes, with no type,
        /// so a second record for the same month is rejected.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            if (AnoMes > 0)
                if (_db.TAB_EFDContribuicoesM350.Where(x => x.CodEmpresasMatriz == CodEmpresasMatriz && x.AnoMes == AnoMes).Count() > 0)
                    _inconformidades.Add(new RegraInvalida("Já existe um lançamento para a Empresa e período(Ano Mês) informado!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.AnoMes)));
        }
        #endregion
    }
}
