/*
 * Stores an additional service for a postal contract card. Each record holds a service code, an
 * additional-service ID and an acronym. Validar stores the validation type and context and calls
 * the inherited Validar(). Include and update run the same sequence: an empty adjustment step,
 * required-field checks, then a uniqueness check on the service code and ID pair. Cancel and
 * delete add no rules.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Data;
using System.Linq;
using Evvavex.Util;
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    
    public class TAB_SIGEPContratosCartaoPostagemServicosAdicionais : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            // AjustarCampos has no body, so only ValidarCampos and ValidarRegistroDuplicado affect
            // the result.
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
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
            // IsNullOrEmpty rejects null and "" but accepts whitespace. A code of " " passes this
            // check.
            if (string.IsNullOrEmpty(CodServicos))
                _inconformidades.Add(new RegraInvalida("Código do serviço não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SIGEPContratosCartaoPostagemServicosAdicionais>(x => x.CodServicos)));

            // The three required-field checks are independent, so a record missing all three gets
            // three messages.
            if (string.IsNullOrEmpty(IDServicosAdicionais))
                _inconformidades.Add(new RegraInvalida("ID do serviço adicional não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SIGEPContratosCartaoPostagemServicosAdicionais>(x => x.IDServicosAdicionais)));

            if (string.IsNullOrEmpty(SiglaServicosAdicionais))
                _inconformidades.Add(new RegraInvalida("Sigla do serviço adicional não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SIGEPContratosCartaoPostagemServicosAdicionais>(x => x.SiglaServicosAdicionais)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Uniqueness covers only CodServicos plus IDServicosAdicionais; the acronym is
            // ignored. Excluding its own Cod lets an update keep its own pair. Example: service
            // "X" with ID "1" under Cod 3 blocks a new row with "X"/"1", even if the acronym
            // differs.
            var dupla = _db.TAB_SIGEPContratosCartaoPostagemServicosAdicionais.Where(serv => serv.Cod != Cod && serv.CodServicos.Equals(CodServicos) && serv.IDServicosAdicionais.Equals(IDServicosAdicionais));
            // This message is attached to Cod, not to the fields that clash.
            if (dupla.Count() > 0)
                _inconformidades.Add(new RegraInvalida("Serviço adicional já cadastrado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SIGEPContratosCartaoPostagemServicosAdicionais>(x => x.Cod)));
        }

//Início campos da tabela TAB_SIGEPContratosCartaoPostagemServicosAdicionais
        public  int Cod { get; set; }
        public  string CodServicos { get; set; }
        public  string IDServicosAdicionais { get; set; }
        public  string SiglaServicosAdicionais { get; set; }
//Fim campos da tabela TAB_SIGEPContratosCartaoPostagemServicosAdicionais

//Início propriedades estrangeiras da tabela TAB_SIGEPContratosCartaoPostagemServicosAdicionais
//Fim propriedades estrangeiras da tabela TAB_SIGEPContratosCartaoPostagemServicosAdicionais
    }

}
