/*
 * Holds one rate line of a Mapa Resumo: its position in the ECF, the percentage, the amount sold
 * and whether it is an ICMS rate. Validar stores the validation type and context, runs the
 * parameterless Validar and writes an audit entry keyed by Cod. Include and update only require a
 * parent map. There is no duplicate check, and delete adds no rules.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelPAF
{
    public class paf_TAB_MapaResumoAliquotas : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();

            new Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria(_db).Gravar(
                auditoriaAcao, string.Format("{0} Alíquota de Mapa Resumo. [{1}]", auditoriaAcao == Jalritor.ERP.Dominio.RegrasDeNegocio.Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", Cod.ToString()), "Mapa Resumo Alíquota", Cod.ToString(), string.Empty, false);
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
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
            // A parent counts as given through either CodMapaResumo or an attached TAB_MapaResumo,
            // so lines built under a new, unsaved map with Cod 0 still pass.
            if (CodMapaResumo == 0 && TAB_MapaResumo == null)
                _inconformidades.Add(new RegraInvalida("Mapa Resumo não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<paf_TAB_MapaResumoAliquotas>(x => x.CodMapaResumo)));
        }

        public paf_TAB_MapaResumoAliquotas() { }

        public int Cod { get; set; }
        public int CodMapaResumo { get; set; }
        public int PosicaoAliquotaECF { get; set; }
        public Nullable<decimal> AliquotaPercentual { get; set; }
        public Nullable<decimal> ValorVendido { get; set; }
        /// <summary>
        /// AliquotaICMS is a plain bool, so a line that never sets it is read as false.
        /// </summary>
        public bool AliquotaICMS { get; set; }
    
        public virtual paf_TAB_MapaResumo TAB_MapaResumo { get; set; }
    }
}
