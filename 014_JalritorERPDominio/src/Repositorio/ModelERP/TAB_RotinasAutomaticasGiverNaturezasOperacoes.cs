/*
 * Links an operation nature to a Giver automatic routine. When no routine is given, the link
 * instead belongs to the session user. Validar stores the validation type and context and calls
 * the inherited Validar(). Include and update first normalize the routine and user codes and then
 * check for a duplicate link using those adjusted values. Cancel throws, and delete checks
 * nothing.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data;
using System.Linq;
using Evvavex.Util;
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    
    public class TAB_RotinasAutomaticasGiverNaturezasOperacoes : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;            
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            // AjustarCampos must run before the duplicate check. The query compares against the
            // adjusted routine and user codes.
            AjustarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
            // Unlike the other hooks, cancel throws a RegraDeNegocioException instead of adding an
            // inconformity.
            throw new RegraDeNegocioException("Método cancelar não implementado.");
        }

        protected override void ValidarAoExcluir()
        {

        }

        private void AjustarCampos()
        {
            // A user code that converts to 0 is cleared to null.
            if (ConversorHelper.Int(CodUsuarios) == 0)
                CodUsuarios = null;

            // With no routine, the row becomes a per-user entry. The routine is set to null and
            // the user is replaced by the logged-in user from the context, overwriting any user
            // sent in.
            if (ConversorHelper.Int(CodRotinasAutomaticasGiver) == 0)
            {
                CodRotinasAutomaticasGiver = null;
                CodUsuarios = _db.SessionUser.Cod;
            }
        }
        
        /// <summary>
        /// Example with routine null and nature 7, saved by session user 3: only another row with
        /// null routine, nature 7 and user 3 counts as a duplicate. With routine 4 and nature 7,
        /// any other row for 4/7 counts, whatever its user.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            // The pair (CodRotinasAutomaticasGiver, CodNaturezasOperacoes) must be unique, per user
            // when the routine is null. The routine code may be null at this point after
            // AjustarCampos. Excluding its own Cod keeps an update from matching itself.
            var dupla = _db.TAB_RotinasAutomaticasGiverNaturezasOperacoes.Where(c =>
                    c.Cod != Cod && c.CodRotinasAutomaticasGiver == CodRotinasAutomaticasGiver && c.CodNaturezasOperacoes == CodNaturezasOperacoes
                    && (CodRotinasAutomaticasGiver != null || c.CodUsuarios == CodUsuarios))
                .Select(c => c.Cod);
            
            // The message is attached to CodNaturezasOperacoes.
            if (dupla.Count() > 0)
                _inconformidades.Add(new RegraInvalida("Natureza de operação já cadastrada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RotinasAutomaticasGiverNaturezasOperacoes>(x => x.CodNaturezasOperacoes)));
        }

//Início campos da tabela TAB_RotinasAutomaticasGiverNaturezasOperacoes
        public int Cod { get; set; }
        public int CodNaturezasOperacoes { get; set; }
        public int? CodRotinasAutomaticasGiver { get; set; }
        public int? CodUsuarios { get; set; }
//Fim campos da tabela TAB_RotinasAutomaticasGiverNaturezasOperacoes

//Início propriedades estrangeiras da tabela TAB_RotinasAutomaticasGiverNaturezasOperacoes
        public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }
        public virtual TAB_RotinasAutomaticasGiver TAB_RotinasAutomaticasGiver { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
//Fim propriedades estrangeiras da tabela TAB_RotinasAutomaticasGiverNaturezasOperacoes
    }

}
