/*
 * Writes receipt diagnostic rows through an Entity Framework context that callers can share
 * through the constructor. Gravar maps a ReceitaDiagnosticos business object onto a new or
 * existing agrotoxico_TAB_ReceitaDiagnosticos row. It then runs the row's Validar with the
 * matching mode, adds the row or marks it modified, and saves only when asked. AtualizarEpoca
 * changes a single column of an existing row and always saves. Both methods rethrow business-rule
 * exceptions wrapped in a new RegraDeNegocioException and let any other exception propagate
 * unchanged.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita
{
    public class GravarReceitaDiagnosticos
    {
        /// <summary>
        /// Context used for every lookup and save; passing a shared context lets Gravar leave
        /// SaveChanges to the caller.
        /// </summary>
        private DataBaseEntities _db = null;

        public GravarReceitaDiagnosticos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Grava as informações da entidade Receita Diagnósticos
        /// </summary>
        /// <param name="receitaDiagnosticos">Entidade Receita Diagnósticos - Entidade de negócio</param>
        /// <param name="persisteEntidade">Informa se pode persistir no banco de dados as informações</param>
        public agrotoxico_TAB_ReceitaDiagnosticos Gravar(ReceitaDiagnosticos receitaDiagnosticos, bool persisteEntidade)
        {
            try
            {
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Insercao;
                agrotoxico_TAB_ReceitaDiagnosticos dataBaseReceitaDiagnosticos = new agrotoxico_TAB_ReceitaDiagnosticos();

                // A positive Cod selects update mode; zero or a negative value means insertion.
                if (receitaDiagnosticos.Cod > 0)
                {
                    dataBaseReceitaDiagnosticos = _db.agrotoxico_TAB_ReceitaDiagnosticos.Find(receitaDiagnosticos.Cod);
                    if (dataBaseReceitaDiagnosticos == null)
                        throw new RegraDeNegocioException("Cadastro do diagnóstico não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    else
                        tipoDeValidacao = TipoDeValidacao.Alteracao;
                }
                else
                {
                    // The owner is set only on insertion, in priority order: parent receipt
                    // object, then CodReceita, then CodUsuarios. A row with no receipt stays
                    // pending for that user, which is what PesquisarItensPendentesUsuario later
                    // finds. Updates never change the owner.
                    if (receitaDiagnosticos.agrotoxico_TAB_Receita != null)
                        dataBaseReceitaDiagnosticos.agrotoxico_TAB_Receita = receitaDiagnosticos.agrotoxico_TAB_Receita;
                    else if (receitaDiagnosticos.CodReceita > 0)
                        dataBaseReceitaDiagnosticos.CodReceita = receitaDiagnosticos.CodReceita;
                    else
                        dataBaseReceitaDiagnosticos.CodUsuarios = receitaDiagnosticos.CodUsuarios;
                }

                dataBaseReceitaDiagnosticos.Dosagem = receitaDiagnosticos.Dosagem;
                dataBaseReceitaDiagnosticos.CodDiagnosticos = receitaDiagnosticos.CodDiagnosticos;
                dataBaseReceitaDiagnosticos.CodUnidadesMedidasAreaTratar = receitaDiagnosticos.CodUnidadesMedidasAreaTratar;
                dataBaseReceitaDiagnosticos.CodUnidadesMedidasDosagem = receitaDiagnosticos.CodUnidadesMedidasDosagem;
                dataBaseReceitaDiagnosticos.QuantidadeMaximaAplicacoes = receitaDiagnosticos.QuantidadeMaximaAplicacoes;
                // Validation runs after all fields are copied. If it throws on insertion, the row
                // was never added to the context, but on update the tracked row already holds the
                // new values.
                dataBaseReceitaDiagnosticos.Validar(tipoDeValidacao, _db);

                if (tipoDeValidacao == TipoDeValidacao.Alteracao)
                {
                    // Marking the whole entry Modified makes SaveChanges write every column of the
                    // row.
                    _db.Entry(dataBaseReceitaDiagnosticos).State = System.Data.Entity.EntityState.Modified;
                }
                else
                    _db.agrotoxico_TAB_ReceitaDiagnosticos.Add(dataBaseReceitaDiagnosticos);

                // With persisteEntidade false, the row stays pending in the context until the
                // caller saves it.
                if (persisteEntidade)
                    _db.SaveChanges();

                return dataBaseReceitaDiagnosticos;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Atualizar a época do item cadastrado
        /// </summary>
        public agrotoxico_TAB_ReceitaDiagnosticos AtualizarEpoca(int cod, string epoca)
        {
            try
            {
                agrotoxico_TAB_ReceitaDiagnosticos dataBaseReceitaDiagnosticos = new agrotoxico_TAB_ReceitaDiagnosticos();

                dataBaseReceitaDiagnosticos = _db.agrotoxico_TAB_ReceitaDiagnosticos.Find(cod);
                if (dataBaseReceitaDiagnosticos == null)
                    throw new RegraDeNegocioException("Cadastro do diagnóstico não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                dataBaseReceitaDiagnosticos.Epoca = epoca;
                dataBaseReceitaDiagnosticos.Validar(TipoDeValidacao.Alteracao, _db);

                // Flags only Epoca as changed; unlike Gravar, this method saves immediately and
                // has no deferral option.
                _db.Entry(dataBaseReceitaDiagnosticos).Property(x => x.Epoca).IsModified = true;

                _db.SaveChanges();

                return dataBaseReceitaDiagnosticos;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
