/*
 * Saves prescriptions that tie a product to a culture and an application type with dose and safety
 * data, and copies diagnostic rows from one prescription. Gravar inserts or updates the
 * prescription row and, on insert only, attaches its diagnostics so both reach the database in one
 * SaveChanges. DuplicarReceita refuses to run when a prescription already exists for the target
 * product, culture and application type. It then recreates the source's diagnostics through
 * GravarReceitaDiagnosticos on the same context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita
{
    public class GravarReceita
    {
        private DataBaseEntities _db;
        public GravarReceita(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// A positive Cod must match an existing row, or a RegraDeNegocioException is thrown; Cod 0
        /// or below inserts a new row.
        /// </summary>
        public agrotoxico_TAB_Receita Gravar(Entidades.Receita receita, bool persisteEntidade)
        {
            try
            {


                var TipoValidacao = TipoDeValidacao.Insert;
                var agrotoxico_TAB_Receita = new agrotoxico_TAB_Receita();
                if (receita.Cod > 0)
                {
                    agrotoxico_TAB_Receita = _db.agrotoxico_TAB_Receita.Find(receita.Cod);
                    if (agrotoxico_TAB_Receita == null)
                        throw new RegraDeNegocioException("Cadastro da receita não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    TipoValidacao = TipoDeValidacao.Update;
                }

                agrotoxico_TAB_Receita.Ativo = receita.Ativo;
                agrotoxico_TAB_Receita.ConversorDose = receita.ConversorDose;
                agrotoxico_TAB_Receita.CodCulturas = receita.CodCulturas;
                agrotoxico_TAB_Receita.CodProdutos = receita.CodProdutos;
                agrotoxico_TAB_Receita.CodTiposAplicacaoAgrotoxicos = receita.CodTiposAplicacaoAgrotoxicos;
                agrotoxico_TAB_Receita.Concentracao = receita.Concentracao;
                agrotoxico_TAB_Receita.Epoca = receita.Epoca;
                agrotoxico_TAB_Receita.Fitoxidade = receita.Fitoxidade;
                agrotoxico_TAB_Receita.Formulacao = receita.Formulacao;
                agrotoxico_TAB_Receita.IntervaloSeguranca = receita.IntervaloSeguranca;
                agrotoxico_TAB_Receita.Observacoes = receita.Observacoes;
                agrotoxico_TAB_Receita.Orientacao = receita.Orientacao;
                agrotoxico_TAB_Receita.Toxidade = receita.Toxidade;

                #region Adiciona Receita de Diagnostico

                // Validation runs on the filled row before it is added, so a rejected insert never
                // reaches the context.
                agrotoxico_TAB_Receita.Validar(TipoValidacao, _db);

                // On update the Diagnosticos list is ignored and the whole row is marked Modified,
                // so every column is written.
                if (TipoValidacao == TipoDeValidacao.Update)
                     _db.Entry(agrotoxico_TAB_Receita).State = EntityState.Modified;
                else
                {
                    //primeiro adiciona a entidade principal
                    _db.agrotoxico_TAB_Receita.Add(agrotoxico_TAB_Receita);

                    //depois adiciona os ítens na entidade
                    if (receita.Diagnosticos != null && receita.Diagnosticos.Count > 0)
                    {
                        // Each diagnostic has its user code cleared, gets a back reference to the
                        // new prescription and is added to its collection, so EF fills its
                        // prescription key when both are saved together.
                        foreach (var itemDiagnosticosEntidade in receita.Diagnosticos)
                        {
                            itemDiagnosticosEntidade.CodUsuarios = null;
                            itemDiagnosticosEntidade.agrotoxico_TAB_Receita = agrotoxico_TAB_Receita;

                            agrotoxico_TAB_Receita.agrotoxico_TAB_ReceitaDiagnosticos.Add(itemDiagnosticosEntidade);
                        }
                    }
                }
                
                if (persisteEntidade)
                    _db.SaveChanges();

                #endregion

                return agrotoxico_TAB_Receita;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }

        }

        /// <summary>
        /// Copies the diagnostics of prescription codReceita; codProdutos, codCulturas and
        /// codTiposAplicacaoAgrotoxicos are used only for the duplicate check. No prescription row
        /// is created here, and this method gives each copy the session user's code and no
        /// CodReceita.
        /// </summary>
        public void DuplicarReceita(int codReceita, int codProdutos, int codCulturas, int codTiposAplicacaoAgrotoxicos, bool persisteEntidade)
        {
            try
            {
                // A match on all three keys blocks duplication whatever its Ativo value. For
                // example, if product 10, culture 3 and type 2 already exist together, this throws
                // before anything is copied.
                var receitaJaExiste = _db.agrotoxico_TAB_Receita.Where(prodCul => prodCul.CodProdutos == codProdutos
                                                                               && prodCul.CodCulturas == codCulturas
                                                                               && prodCul.CodTiposAplicacaoAgrotoxicos == codTiposAplicacaoAgrotoxicos).FirstOrDefault();

                if (receitaJaExiste != null)
                    throw new RegraDeNegocioException("Receita não pode ser duplicada pois já existe para o produto/cultura/tipo de aplicação selecionados");

                // The source rows are materialized with ToList. An empty source copies nothing but
                // still saves when asked.
                var receitasDiagnosticos = _db.agrotoxico_TAB_ReceitaDiagnosticos.Where(x => x.CodReceita == codReceita).ToList();
                foreach (var item in receitasDiagnosticos)
                {
                    // Each copy is saved with persistence off, so all of them commit in the final
                    // SaveChanges.
                    var receitaDiag = new GravarReceitaDiagnosticos(_db).Gravar(
                            new ReceitaDiagnosticos()
                            {
                                CodUsuarios = _db.SessionUser.Cod
                                                ,CodDiagnosticos = item.CodDiagnosticos
                                                ,Dosagem = item.Dosagem
                                                ,CodUnidadesMedidasDosagem = item.CodUnidadesMedidasDosagem
                                                ,CodUnidadesMedidasAreaTratar = item.CodUnidadesMedidasAreaTratar
                                                ,QuantidadeMaximaAplicacoes = item.QuantidadeMaximaAplicacoes
                            }
                            , false
                     );

                    // Epoca is not in the object passed to Gravar, so it is copied onto the
                    // returned row afterwards, before the save below.
                    receitaDiag.Epoca = item.Epoca;
                }

                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rethrown with the same message and the original as
                // inner exception; other exceptions pass through.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
