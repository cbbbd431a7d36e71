/*
 * Saves a document-sending rule together with its links to companies, operation natures, clients,
 * products and product groups, all through one shared Entity Framework context. On edit, the
 * existing row is loaded by key, its current links are queued for removal through
 * ExcluirAssociacoes, and new links are rebuilt from the view model. On insert, a new row is
 * created instead. Each link is built by its own writer, which gets the same context with
 * persistence off, so every change stays pending together until one SaveChanges, which runs here
 * only when the caller asks for it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.NaturezasOperacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Produtos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.ProdutosGrupos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Empresas;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos
{
    public class GravarRegrasEnvioDocumentos
    {
        /// <summary>
        /// Context shared with the link writers and ExcluirAssociacoes, so removals and additions
        /// from all of them are committed by the same SaveChanges.
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Passing a context lets a caller combine this save with other pending work; with none,
        /// the instance opens its own.
        /// </summary>
        public GravarRegrasEnvioDocumentos(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities(); else _db = db;
        }

        /// <summary>
        /// Returns the tracked rule entity; with persisteEntidade false nothing is written yet and
        /// the caller must call SaveChanges on the same context.
        /// </summary>
        public TAB_RegrasEnvioDocumentos Gravar(MV_RegrasEnvioDocumentos mvRegrasEnvioDocumentos, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasEnvioDocumentos regrasEnvioDocumentos = null;

                TipoDeValidacao _tipoDeValidacao = TipoDeValidacao.ValidacaoInsercao;

                if (mvRegrasEnvioDocumentos.Edit)
                {
                    // Edit mode looks the rule up by Cod; a missing row stops the save with a
                    // business exception before anything is changed.
                    regrasEnvioDocumentos = _db.TAB_RegrasEnvioDocumentos.Find(mvRegrasEnvioDocumentos.Cod);
                    if (regrasEnvioDocumentos == null)
                        throw new RegraDeNegocioException("Regra de Envio de Documentos não encontrada para ser editada");

                    _tipoDeValidacao = TipoDeValidacao.ValidacaoAlteracao;

                    // On edit, the old links are marked for removal and saved together with
                    // the rule. The links rebuilt
                    // below then replace them instead of adding to them.
                    ExcluirAssociacoes(regrasEnvioDocumentos.Cod, false);
                }
                else
                {
                    regrasEnvioDocumentos = new TAB_RegrasEnvioDocumentos();
                }

                // Only these three scalar fields come from the view model; Cod is not copied, so
                // on edit the key of the row loaded above is kept.
                regrasEnvioDocumentos.Ativo = mvRegrasEnvioDocumentos.Ativo;
                regrasEnvioDocumentos.EnviarEmail = mvRegrasEnvioDocumentos.EnviarEmail;
                regrasEnvioDocumentos.Descricao = mvRegrasEnvioDocumentos.Descricao;

                if (mvRegrasEnvioDocumentos.EmpresasRegrasEnvioDocumentos.Count > 0)
                {
                    foreach (var empresa in mvRegrasEnvioDocumentos.EmpresasRegrasEnvioDocumentos)
                    {
                        // Pointing each link at the rule object, rather than at a key, lets the
                        // foreign key be filled in at save time even when the rule is new.
                        empresa.TAB_RegrasEnvioDocumentos = regrasEnvioDocumentos;
                        // The writer gets this context and false, so the link stays pending and is
                        // saved in the same call as the rule.
                        TAB_RegrasEnvioDocumentosEmpresas empresRegrasEnvioDocumentos = new GravarRegrasEnvioDocumentosEmpresas(_db).Gravar(empresa, false);
                        _db.TAB_RegrasEnvioDocumentosEmpresas.Add(empresRegrasEnvioDocumentos);
                    }
                }

                if (mvRegrasEnvioDocumentos.NaturezasRegrasEnvioDocumentos.Count > 0)
                {
                    foreach (var natureza in mvRegrasEnvioDocumentos.NaturezasRegrasEnvioDocumentos)
                    {
                        natureza.TAB_RegrasEnvioDocumentos = regrasEnvioDocumentos;
                        TAB_RegrasEnvioDocumentosNaturezas regrasEnvioDocumentosNaturezas = new GravarRegrasEnvioDocumentosNaturezasOperacao(_db).Gravar(natureza, false);
                        _db.TAB_RegrasEnvioDocumentosNaturezas.Add(regrasEnvioDocumentosNaturezas);
                    }
                }

                if (mvRegrasEnvioDocumentos.ClientesRegrasEnvioDocumentos.Count > 0)
                {
                    foreach (var cliente in mvRegrasEnvioDocumentos.ClientesRegrasEnvioDocumentos)
                    {
                        cliente.TAB_RegrasEnvioDocumentos = regrasEnvioDocumentos;
                        TAB_RegrasEnvioDocumentosClientes regrasEnvioDocumentosClientes = new GravarRegrasEnvioDocumentosClientes(_db).Gravar(cliente, false);
                        _db.TAB_RegrasEnvioDocumentosClientes.Add(regrasEnvioDocumentosClientes);
                    }
                }

                if (mvRegrasEnvioDocumentos.ProdutosRegrasEnvioDocumentos.Count > 0)
                {
                    foreach (var produto in mvRegrasEnvioDocumentos.ProdutosRegrasEnvioDocumentos)
                    {
                        produto.TAB_RegrasEnvioDocumentos = regrasEnvioDocumentos;
                        TAB_RegrasEnvioDocumentosProdutos regrasEnvioDocumentosProdutos = new GravarRegrasEnvioDocumentosProdutos(_db).Gravar(produto, false);
                        _db.TAB_RegrasEnvioDocumentosProdutos.Add(regrasEnvioDocumentosProdutos);
                    }
                }

                if (mvRegrasEnvioDocumentos.ProdutosGruposRegrasEnvioDocumentos.Count > 0)
                {
                    foreach (var produtoGrupo in mvRegrasEnvioDocumentos.ProdutosGruposRegrasEnvioDocumentos)
                    {
                        produtoGrupo.TAB_RegrasEnvioDocumentos = regrasEnvioDocumentos;
                        TAB_RegrasEnvioDocumentosProdutosGrupos regrasEnvioDocumentosProdutosGrupos = new GravarRegrasEnvioDocumentosProdutosGrupos(_db).Gravar(produtoGrupo, false);
                        _db.TAB_RegrasEnvioDocumentosProdutosGrupos.Add(regrasEnvioDocumentosProdutosGrupos);
                    }
                }

                // Validation runs after the links are attached, using the insert or update mode
                // chosen above.
                regrasEnvioDocumentos.Validar(_tipoDeValidacao, _db);
                // An edited rule is marked Modified so all of its columns are updated; a new one
                // is added to the set.
                if (mvRegrasEnvioDocumentos.Edit)
                    _db.Entry(regrasEnvioDocumentos).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_RegrasEnvioDocumentos.Add(regrasEnvioDocumentos);

                // Without this flag the caller decides when the rule, its links and the queued
                // removals are written.
                if (persisteEntidade)
                    _db.SaveChanges();

                return regrasEnvioDocumentos;
            }
            catch (RegraDeNegocioException e)
            {
                // Business errors are rethrown with the same message and the original as inner
                // exception; other exceptions pass through untouched.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
        /// <summary>
        /// Loads the rows of all five link tables for rule cod and marks them for deletion; for
        /// example, a rule with two clients and one product has three rows removed. With
        /// persisteEntidade false the deletions take effect at the next SaveChanges.
        /// </summary>
        public void ExcluirAssociacoes(int cod, bool persisteEntidade)
        {

            var empresasDb = _db.TAB_RegrasEnvioDocumentosEmpresas.Where(x => x.CodRegrasEnvioDocumentos == cod).ToList();
            _db.TAB_RegrasEnvioDocumentosEmpresas.RemoveRange(empresasDb);
            var naturezasDb = _db.TAB_RegrasEnvioDocumentosNaturezas.Where(x => x.CodRegrasEnvioDocumentos == cod).ToList();
            _db.TAB_RegrasEnvioDocumentosNaturezas.RemoveRange(naturezasDb);
            var produtosGruposDb = _db.TAB_RegrasEnvioDocumentosProdutosGrupos.Where(x => x.CodRegrasEnvioDocumentos == cod).ToList();
            _db.TAB_RegrasEnvioDocumentosProdutosGrupos.RemoveRange(produtosGruposDb);
            var produtosDb = _db.TAB_RegrasEnvioDocumentosProdutos.Where(x => x.CodRegrasEnvioDocumentos == cod).ToList();
            _db.TAB_RegrasEnvioDocumentosProdutos.RemoveRange(produtosDb);
            var clientesDb = _db.TAB_RegrasEnvioDocumentosClientes.Where(x => x.CodRegrasEnvioDocumentos == cod).ToList();
            _db.TAB_RegrasEnvioDocumentosClientes.RemoveRange(clientesDb);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
