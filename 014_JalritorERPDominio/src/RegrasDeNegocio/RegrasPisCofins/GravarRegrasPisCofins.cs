/*
 * Inserts or updates a Pis/Cofins rule from its MV_RegrasPisCofins model. In edit mode the stored
 * row is loaded by Cod and marked Modified; otherwise a new row gets the next Cod from a
 * repository bound to the same context. Every scalar field is copied from the model and the entity
 * is validated for the chosen operation. On insert only, the four linked collections are built by
 * their own writers and added to the shared context. Saving is optional, so a caller can batch
 * this with other changes.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Empresas;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NaturezaOperacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NCM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.ProdutosCategoriaFiscal;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins
{
    public class GravarRegrasPisCofins
    {
        private DataBaseEntities _db;

        public GravarRegrasPisCofins(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Returns the tracked entity even when persisteEntidade is false, so its Cod is already
        /// set for callers that link more rows before saving.
        /// </summary>
        public TAB_RegrasPisCofins Gravar(Entidades.MV_RegrasPisCofins mvRegrasPisCofins, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasPisCofins entidade = null;
                // Binding Context to _db makes GetNext read from the same context that will
                // receive the new row.
                RepositorioEF<TAB_RegrasPisCofins> _repositorio = new RepositorioEF<TAB_RegrasPisCofins>() { Context = this._db };

                // Defaults to insertion and switches to Edicao only after the existing row is
                // found.
                var tipo = TipoDeValidacao.Insercao;

                if (mvRegrasPisCofins.Edit)
                {
                    // Edit uses the model's Cod, and a missing row aborts before any field is
                    // overwritten.
                    entidade = _db.TAB_RegrasPisCofins.Find(mvRegrasPisCofins.Cod);

                    if (entidade == null)
                        throw new RegraDeNegocioException("Regra de Pis/Cofins não encontrada para ser editada.");

                    tipo = TipoDeValidacao.Edicao;
                }
                else
                {
                    entidade = new TAB_RegrasPisCofins();
                    // The key comes from GetNext over the Cod column and is set before validation
                    // and before Add.
                    entidade.Cod = _repositorio.GetNext(x => x.Cod);
                }

                // Every mapped field is overwritten from the model, including null or zero values,
                // so on edit a model value that is left empty replaces what is stored.
                entidade.Ativo = mvRegrasPisCofins.Ativo;
                entidade.Descricao = mvRegrasPisCofins.Descricao;
                entidade.CodClientes = mvRegrasPisCofins.CodClientes;                
                entidade.TipoPessoa = mvRegrasPisCofins.CodTipoPessoa;                
                entidade.CodRegime = mvRegrasPisCofins.CodRegime;
                entidade.CodClientesAtividadeFiscal = mvRegrasPisCofins.CodClientesAtividadeFiscal;
                entidade.CodProdutos = mvRegrasPisCofins.CodProdutos;
                entidade.CFOP = mvRegrasPisCofins.CFOP;                
                entidade.Pis = mvRegrasPisCofins.Pis;                
                entidade.Cofins = mvRegrasPisCofins.Cofins;                
                entidade.CSTPis = mvRegrasPisCofins.CSTPis;               
                entidade.CSTCofins = mvRegrasPisCofins.CSTCofins;
                entidade.AliquotaPis = mvRegrasPisCofins.AliquotaPIS;
                entidade.AliquotaCofins = mvRegrasPisCofins.AliquotaCofins;                
                entidade.CodTipoCreditoPisCofins = mvRegrasPisCofins.CodTipoCreditoPisCofins;
                entidade.CodigoContribuicaoSocial = mvRegrasPisCofins.CodigoContribuicaoSocial;
                entidade.NaturezaReceitaPisCofins = mvRegrasPisCofins.NaturezaReceitaPisCofins;
                entidade.BaseCalculoCreditoPisCofins = mvRegrasPisCofins.BaseCalculoCreditoPisCofins;
                entidade.UtilizarLucroBaseCalculoPisCofins = mvRegrasPisCofins.UtilizarLucroBaseCalculoPisCofins;
                entidade.DiminuirValorICMBasePisCofins = mvRegrasPisCofins.DiminuirValorICMBasePisCofins;
                entidade.DiminuirValorSTBasePisCofins = mvRegrasPisCofins.DiminuirValorSTBasePisCofins;
                entidade.PercentualReducaoBaseCalculoPisCofins = mvRegrasPisCofins.PercentualReducaoBaseCalculoPisCofins;
                entidade.Mensagem = mvRegrasPisCofins.Mensagem;
                
                // Validation sees the fully populated entity and runs before the entity is
                // attached or added to the context.
                entidade.Validar(tipo, _db);

                //regras Pis e Cofins Capa
                if (mvRegrasPisCofins.Edit)
                    _db.Entry(entidade).State = EntityState.Modified;
                else
                    _db.TAB_RegrasPisCofins.Add(entidade);
                
                // Linked rows are written only on insert. In edit mode the four collections are
                // ignored and the existing links stay as stored. Each child model first receives
                // the parent entity so the child writer can link to it.
                if (mvRegrasPisCofins.NaturezasOperacaoRegrasPisCofins.Count > 0 && !mvRegrasPisCofins.Edit)
                {
                    foreach (var mvRegrasPC in mvRegrasPisCofins.NaturezasOperacaoRegrasPisCofins)
                    {
                        mvRegrasPC.TAB_RegrasPisCofins = entidade;

                        // The child writer runs with persistence off and returns the entity, which
                        // is then added here so it is saved with the parent.
                        var entidadePC = new GravarRegrasPisCofinsNaturezaOperacao(_db).Gravar(mvRegrasPC, false);
                        
                        _db.TAB_RegrasPisCofinsNaturezaOperacao.Add(entidadePC);
                    }
                }

                //codigos NCM
                if (mvRegrasPisCofins.NCMRegrasPisCofins.Count > 0 && !mvRegrasPisCofins.Edit)
                {
                    foreach (var mvNCMRegrasPis in mvRegrasPisCofins.NCMRegrasPisCofins)
                    {
                        mvNCMRegrasPis.TAB_RegrasPisCofins = entidade;

                        var entidadeNCM = new GravarRegrasPisCofinsNCM(_db).Gravar(mvNCMRegrasPis, false);

                        _db.TAB_RegrasPisCofinsNCM.Add(entidadeNCM);
                    }
                }

                //empresas
                if (mvRegrasPisCofins.EmpresasRegrasPisCofins.Count > 0 && !mvRegrasPisCofins.Edit)
                {
                    foreach (var mvEmpresas in mvRegrasPisCofins.EmpresasRegrasPisCofins)
                    {
                        mvEmpresas.TAB_RegrasPisCofins = entidade;

                        var entidadeNCM = new GravarRegrasPisCofinsEmpresas(_db).Gravar(mvEmpresas, false);

                        _db.TAB_RegrasPisCofinsEmpresas.Add(entidadeNCM);
                    }
                }

                //produtos Categoria Fiscal
                if (mvRegrasPisCofins.ProdutosCategoriaFiscalRegrasPisCofins.Count > 0 && !mvRegrasPisCofins.Edit)
                {
                    foreach (var mvProdutosCategoriaFiscal in mvRegrasPisCofins.ProdutosCategoriaFiscalRegrasPisCofins)
                    {
                        mvProdutosCategoriaFiscal.TAB_RegrasPisCofins = entidade;

                        var entidadeNCM = new GravarRegrasPisCofinsProdutosCategoriaFiscal(_db).Gravar(mvProdutosCategoriaFiscal, false);

                        _db.TAB_RegrasPisCofinsProdutosCategoriaFiscal.Add(entidadeNCM);
                    }
                }
                
                // One SaveChanges commits the parent and all linked rows together.
                if (persisteEntidade)
                    _db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rethrown with the same message and the original as
                // inner exception; other exceptions pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
