/*
 * Creates or updates one nature-of-operation link of a Giver routine from its view model. A
 * positive Cod loads the existing row and validates it as EDICAO; otherwise a new entity is
 * validated as CADASTRO. Only the nature code and the routine code are copied from the view model.
 * The entity is returned even when SaveChanges is deferred, so a caller can save it later on the
 * same context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.NaturezasOperacoes.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Giver.NaturezasOperacoes
{
    public class GravarRotinasAutomaticasGiverNaturezasOperacoes
    {
        private DataBaseEntities _db;

        public GravarRotinasAutomaticasGiverNaturezasOperacoes(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasGiverNaturezasOperacoes Gravar(MV_RotinasAutomaticasGiverNaturezasOperacoes mvRotinasAutomaticasGiverNaturezasOperacoes, bool persisteEntidade)
        {
            try
            {
                TAB_RotinasAutomaticasGiverNaturezasOperacoes rotinasAutomaticasGiverNaturezasOperacoes;
                TipoDeValidacao tipoValidacao;

                // A Cod of zero or below means insert.
                if (mvRotinasAutomaticasGiverNaturezasOperacoes.Cod > 0)
                { //edicao 

                    tipoValidacao = TipoDeValidacao.EDICAO;

                    // A missing row raises a business-rule error instead of falling back to an
                    // insert.
                    rotinasAutomaticasGiverNaturezasOperacoes = _db.TAB_RotinasAutomaticasGiverNaturezasOperacoes.Find(mvRotinasAutomaticasGiverNaturezasOperacoes.Cod);

                    if (rotinasAutomaticasGiverNaturezasOperacoes == null)
                        throw new RegraDeNegocioException("Configuração de integração Giver não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                }
                else
                {
                    rotinasAutomaticasGiverNaturezasOperacoes = new TAB_RotinasAutomaticasGiverNaturezasOperacoes();

                    tipoValidacao = TipoDeValidacao.CADASTRO;
                }

                rotinasAutomaticasGiverNaturezasOperacoes.CodNaturezasOperacoes = mvRotinasAutomaticasGiverNaturezasOperacoes.CodNaturezasOperacoes;
                rotinasAutomaticasGiverNaturezasOperacoes.CodRotinasAutomaticasGiver = mvRotinasAutomaticasGiverNaturezasOperacoes.CodRotinasAutomaticasGiver;

                // Validation runs after the fields are copied, so it sees the new values, and
                // before the entity is marked modified or added.
                rotinasAutomaticasGiverNaturezasOperacoes.Validar(tipoValidacao, _db);

                // Setting the state to Modified marks every property of the entity as changed for
                // the update.
                if (tipoValidacao == TipoDeValidacao.EDICAO)
                    _db.Entry(rotinasAutomaticasGiverNaturezasOperacoes).State = EntityState.Modified;
                else
                    _db.TAB_RotinasAutomaticasGiverNaturezasOperacoes.Add(rotinasAutomaticasGiverNaturezasOperacoes);

                // When false, nothing is written until the caller calls SaveChanges on the same
                // context.
                if (persisteEntidade)
                    _db.SaveChanges();

                return rotinasAutomaticasGiverNaturezasOperacoes;
            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows a new RegraDeNegocioException that keeps the message and holds the
                // original as its inner exception; other exception types pass through unwrapped.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
