/*
 * Stores one lot line of a seed treatment: the lot text, the treated quantity, and a link to its
 * parent treatment. Validar stores the validation type and context and calls the inherited
 * Validar(). Only include checks anything: the quantity must be greater than zero. Update, cancel
 * and delete add no rules.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using Evvavex.Util;
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    
    public class TAB_TratamentosSementesLotes : EntidadeRN, IEntidade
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

        /// <summary>
        /// Updates are not checked, so an existing lot can be saved with a zero or negative
        /// quantity.
        /// </summary>
        protected override void ValidarAoAtualizar()
        {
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
            // Values of 0 and below are rejected. For example, 0 and -1.5 both fail, while 0.01
            // passes.
            if (ConversorHelper.Decimal(this.QuantidadeTratada) <= 0)
            {
                // The property name passed to the RegraInvalida has the lot text appended to it.
                // For lot "L01" it is the name returned for QuantidadeTratada followed by "L01".
                _inconformidades.Add(new RegraInvalida("Não é possível gravar um tratamento com quantidade zero ou negativa.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TratamentosSementesLotes>(x => x.QuantidadeTratada) + this.Lote));
            }
        }

//Início campos da tabela TAB_TratamentosSementesLotes
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        /// <summary>
        /// Refers to the parent treatment, reached through TAB_TratamentosSementes.
        /// </summary>
        public int CodTratamentosSementes { get; set; }
        public string Lote { get; set; }
        public decimal QuantidadeTratada { get; set; }
//Fim campos da tabela TAB_TratamentosSementesLotes

//Início propriedades estrangeiras da tabela TAB_TratamentosSementesLotes

        public virtual TAB_TratamentosSementes TAB_TratamentosSementes { get; set; }
    }  

}
