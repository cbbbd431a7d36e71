/*
 * Models one scale of a matrix input criterion, carrying a weight and a description, and validates
 * it against the activity matrix records that may reference it. Validar stores the mode and
 * context, then the inherited flow calls the hooks. Insert and update require a description of 1
 * to 500 characters, a weight above zero, and a description not already used by another scale of
 * the same criterion. Delete is refused with an exception when any activity matrix row still links
 * the scale. Field problems are gathered in _inconformidades rather than thrown.
 */
using System.Linq;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Diagnostics.CodeAnalysis;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    public class crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas : EntidadeRN, IEntidade
    {
        public crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas()
        {
            // Keeps the collection of linked activity matrices non-null for newly created scales.
            this.crm_TAB_AtividadesMatriz = new HashSet<crm_TAB_AtividadesMatriz>();
        }

        public int Cod { get; set; }
        public int CodAtividadesGruposMatrizCriteriosEntrada { get; set; }
        public int Peso { get; set; }
        public string Descricao { get; set; }
        public bool Ativo { get; set; }

        public virtual crm_TAB_AtividadesGruposMatrizCriteriosEntrada crm_TAB_AtividadesGruposMatrizCriteriosEntrada { get; set; }
        public virtual ICollection<crm_TAB_AtividadesMatriz> crm_TAB_AtividadesMatriz { get; set; }

        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // Set before Validar because the duplicate and delete checks read _db.
            _tipoDeValidacao = tipoDeValidacao;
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

        protected override void ValidarAoExcluir()
        {
            // Queried without tracking, since only the existence of a linking row matters; a
            // single match is enough to block deletion.
            var consultaMatriz = from matriz in _db.crm_TAB_AtividadesMatriz.AsNoTracking()
                                 where matriz.CodAtividadesGruposMatrizCriteriosEntradaEscalas == Cod
                                 select matriz;

            if(consultaMatriz.Any())
                throw new RegraDeNegocioException("Escala não pode ser excluída porque existem atividades cuja matriz está vinculada À escala. Escala: [" + Descricao + "]");
        }

        private void ValidarCampos()
        {
            if (string.IsNullOrEmpty(this.Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas>(x => x.Descricao)));
            else if (this.Descricao.Length > 500)
                _inconformidades.Add(new RegraInvalida("Descrição não pode conter mais de 500 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas>(x => x.Descricao)));
         
            // Zero and negative weights are both rejected, so the smallest accepted weight is 1.
            if(this.Peso <= 0)
                _inconformidades.Add(new RegraInvalida("Peso não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas>(x => x.Peso)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Excludes its own Cod so an update may keep its description, and compares only scales
            // of the same criterion.
            var consulta = from escalas in _db.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas
                           where escalas.Cod != this.Cod
                           && escalas.Descricao.Equals(this.Descricao)
                           && escalas.CodAtividadesGruposMatrizCriteriosEntrada == CodAtividadesGruposMatrizCriteriosEntrada
                           select escalas;

            if (consulta.Any())
            {
                _inconformidades.Add(new RegraInvalida(string.Format("Escala já cadastrado para este critério.", this.Descricao),
                    ReflectionHelper.RecuperaNomeDaPropriedade<crm_TAB_AtividadesGruposMatriz>(x => x.Descricao)));
            }
        }
    }
}
