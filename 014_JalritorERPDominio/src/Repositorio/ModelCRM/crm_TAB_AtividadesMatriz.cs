/*
 * Links a user, optionally an activity, and optionally an input-criterion scale in an activity
 * matrix record; its validation only normalizes the scale link before insert or update.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Diagnostics.CodeAnalysis;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    public class crm_TAB_AtividadesMatriz : EntidadeRN, IEntidade
    {
        public int Cod { get; set; }
        public int CodUsuarios { get; set; }
        public int? CodAtividades { get; set; }
        /// <summary>
        /// Nullable because a matrix record may have no scale; the scale's delete check looks for
        /// rows holding this code.
        /// </summary>
        public int? CodAtividadesGruposMatrizCriteriosEntradaEscalas { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual crm_TAB_Atividades crm_TAB_Atividades { get; set; }
        public virtual crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas { get; set; }

        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustarCampos()
        {
            // A 0 from input is turned into null, so the record is saved with no scale link rather
            // than a reference to key 0.
            if(CodAtividadesGruposMatrizCriteriosEntradaEscalas == 0)
                CodAtividadesGruposMatrizCriteriosEntradaEscalas = null;
        }

    }
}
