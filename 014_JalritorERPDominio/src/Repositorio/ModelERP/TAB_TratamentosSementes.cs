/*
 * Records one seed treatment: company, product, treatment type and date, with a collection of
 * treated lots. Validar stores the validation type and context and calls the inherited Validar().
 * Include and update check the required fields. Delete adds nothing to the rules but marks the
 * loaded lots for removal from the context, so they go with their parent. Cancel adds no rules.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using Evvavex.Util;
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    
    public class TAB_TratamentosSementes : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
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
        }

        protected override void ValidarAoExcluir()
        {
            // Deleting a treatment also removes its lots from the context, so they are deleted
            // alongside the parent.
            RemoveRegistrosEstrangeiros();
        }

        private void AjustarCampos()
        {
            
        }

        /// <summary>
        /// Each check returns as soon as it fails, so only the first missing field is reported.
        /// With no company and no product, only "Informe uma empresa." appears, and the next save
        /// then reports the product.
        /// </summary>
        private void ValidarCampos()
        {
            if (ConversorHelper.Int(CodEmpresas) == 0)
            {
                _inconformidades.Add(new RegraInvalida("Informe uma empresa.",ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TratamentosSementes>(x => x.CodEmpresas)));
                return;
            }

            if (ConversorHelper.Int(CodProdutos) == 0)
            {
                _inconformidades.Add(new RegraInvalida("Informe um produto.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TratamentosSementes>(x => x.CodProdutos)));
                return;
            }
                
            if (ConversorHelper.Int(CodSementesTratamentos) == 0)
            {
                _inconformidades.Add(new RegraInvalida("Informe um tratamento de sementes.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TratamentosSementes>(x => x.CodSementesTratamentos)));
                return;
            }
                
            // A DateTime left at its default, DateTime.MinValue, counts as no date given.
            if (DataTratamento == DateTime.MinValue)
            {
                _inconformidades.Add(new RegraInvalida("Informe uma data.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TratamentosSementes>(x => x.DataTratamento)));
                return;
            }
                
        }

        /// <summary>
        /// Only the lots in this instance's collection are removed, and RemoveRange just marks them
        /// in the context. They are deleted when the context saves. The null check covers a
        /// collection set to null after construction.
        /// </summary>
        private void RemoveRegistrosEstrangeiros()
        {
            if (this.TAB_TratamentosSementesLotes != null)
                _db.TAB_TratamentosSementesLotes.RemoveRange(this.TAB_TratamentosSementesLotes);
        }

//Início campos da tabela TAB_TratamentosSementes
        public TAB_TratamentosSementes()
            {
                // A new treatment starts with an empty, non-null set of lots.
                this.TAB_TratamentosSementesLotes = new HashSet<TAB_TratamentosSementesLotes>();
            }
    
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public int CodSementesTratamentos { get; set; }
        public System.DateTime DataTratamento { get; set; }
//Fim campos da tabela TAB_TratamentosSementes

//Início propriedades estrangeiras da tabela TAB_TratamentosSementes

        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
        public virtual TAB_SementesTratamentos TAB_SementesTratamentos { get; set; }
        public virtual ICollection<TAB_TratamentosSementesLotes> TAB_TratamentosSementesLotes { get; set; }
    }  

}
