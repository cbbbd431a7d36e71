/*
 * Holds one contribution adjustment for a company, a month and a PIS/COFINS type, and checks it
 * before it is stored. The adjustment carries a contribution code, an adjustment indicator and
 * code, a document number, a description, a reference date and an amount. Validar stores the
 * validation kind and the database context in inherited fields, runs EntidadeRN.Validar, and then
 * writes an audit line that includes the contribution code. Insert runs the field checks and then
 * a duplicate lookup, update runs only the field checks, and cancel and delete add nothing.
 * Failures are collected in _inconformidades and not thrown.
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
    public class TAB_EFDContribuicoesM220M620 : EntidadeRN, IEntidade
    {
        #region Campos

        /// <summary>
        /// Identity key assigned by the database; it is only written into the audit text here.
        /// </summary>
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public int? CodEmpresasMatriz { get; set; }

        public TipoPISCOFINS Tipo { get; set; }
        /// <summary>
        /// Six-digit period number with the month last, such as 202403.
        /// </summary>
        public int AnoMes { get; set; }
        /// <summary>
        /// Byte code in the range 0 to 255, where 0 means "not informed". It is part of the
        /// duplicate key.
        /// </summary>
        public Byte CodigoContribuicao { get; set; }
        public IndicadorAjusteEFDContribuicoes IndicadorAjuste { get; set; }
        /// <summary>
        /// Exactly two characters are required.
        /// </summary>
        public string CodigoAjuste { get; set; }
        public string NumeroDocumento { get; set; }
        public string DescricaoAjuste { get; set; }
        public DateTime? DataReferencia { get; set; }
        public decimal? Valor { get; set; }

        #endregion

        #region Validação

        /// <summary>
        /// Both fields are set before base.Validar, because the duplicate lookup reads _db. The
        /// audit entry is written afterwards and is labelled "Excluiu" only when auditoriaAcao is
        /// Auditoria.Acao.Excluiu, otherwise "Gravou". A null company prints as empty text.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            base.Validar();

            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} EFD Contribuiçoes Registro M220 M620 [Cod.:{1} - Emp.:{2} - Ano Mês:{3} - Tipo:{4} - Cod.Contr.:{5}]", auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou",
                                                                                                                                                                                                        Cod.ToString(),
                                                                                                                                                                                                        CodEmpresasMatriz.ToString(),
                                                                                                                                                                                                        AnoMes.ToString(),
                                                                                                                                                                                                        Tipo.ToString(),
                                                                                                                                                                                                        CodigoContribuicao.ToString()), "EFDContribuicoesM220M620", Cod.ToString());
        }

        /// <summary>
        /// The field rules run before the database query, and the query runs only on insert.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        /// <summary>
        /// The duplicate lookup is not repeated on update.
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
        /// Every rule is evaluated independently, so several messages can point at the same
        /// property. For example, AnoMes 0 fails both the "not informed" rule and the six-digit
        /// rule.
        /// </summary>
        private void ValidarCampos()
        {

            if (CodEmpresasMatriz.ConvertInt() == 0)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.CodEmpresasMatriz)));

            if (AnoMes == 0)
                _inconformidades.Add(new RegraInvalida("Período(Ano Mês) não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.AnoMes)));

            if (AnoMes.ToString().Length != 6)
                _inconformidades.Add(new RegraInvalida("Ano Mês inválido.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.AnoMes)));

            // Guarded by the length test so the helper always reads inside the string. For 202415
            // the two characters at position 4 are 15, which is above 12, so it is flagged.
            if ((AnoMes.ToString().Length == 6) && (TextoHelper.Substring(AnoMes.ToString(), 4, 2).ConvertInt() > 12))
                _inconformidades.Add(new RegraInvalida("Mês inválido.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.AnoMes)));

            // The byte is converted to int before comparing, so only a value of 0 counts as
            // missing.
            if (CodigoContribuicao.ConvertInt() == 0)
                _inconformidades.Add(new RegraInvalida("Código da Contribuição não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.CodigoContribuicao)));

            // An empty string fails this rule and the length rule below; "7" fails only the length
            // rule, and "07" passes both.
            if (string.IsNullOrEmpty(CodigoAjuste))
                _inconformidades.Add(new RegraInvalida("Código do Ajuste não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.CodigoAjuste)));

            if (CodigoAjuste == null || CodigoAjuste.ToString().Length != 2)
                _inconformidades.Add(new RegraInvalida("Código do Ajuste inválido.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.CodigoAjuste)));

            // Null and zero are both rejected; any other amount passes.
            if (Valor == null || Valor == 0)
                _inconformidades.Add(new RegraInvalida("Valor do Ajuste não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.Valor)));

            // Null and DateTime.MinValue both count as an unset date.
            if (DataReferencia == null || DataReferencia == DateTime.MinValue)
                _inconformidades.Add(new RegraInvalida("Data Referência não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM110M510>(x => x.DataReferencia)));
        }

        /// <summary>
        /// Runs only when AnoMes is positive. The key is company, AnoMes, CodigoContribuicao and
        /// Tipo, and a single match is enough to reject the insert.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            if (AnoMes > 0)
                if (_db.TAB_EFDContribuicoesM220M620.Where(x => x.CodEmpresasMatriz == CodEmpresasMatriz && x.AnoMes == AnoMes && x.CodigoContribuicao == CodigoContribuicao && x.Tipo == Tipo).Count() > 0)
                    _inconformidades.Add(new RegraInvalida("Já existe um lançamento para Empresa, período(Ano Mês) informado e Código de Contribuição!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesM220M620>(x => x.AnoMes)));
        }
        #endregion
    }
}
