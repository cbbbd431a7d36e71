/*
 * Saves a price-table assignment rule from its view model into the Entity Framework context. It
 * loads the stored row when Cod is positive or creates a new one, copies person type and
 * description, validates, and marks the row modified or added. For each non-empty criterion list
 * it removes the rule's existing child rows on edit and adds new ones built by the matching
 * per-criterion writer. Every writer shares this same context and is called with persist false, so
 * parent and children stay pending together until the single SaveChanges below or the caller's
 * own.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Clientes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Clientes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Regra.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.UF;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.UF.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.AtividadeFiscal;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.AtividadeFiscal.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.CategoriaCliente;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.CategoriaCliente.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Situacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Situacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.ProdutosPrecosTipos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.ProdutosPrecosTipos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Regra
{
    /// <summary>
    /// Classe que efetua a gravação de Regras de Atribuição para Tabelas de Preços
    /// </summary>
    public class GravarRegrasAtribuicaoTabelasPrecos
    {

        /// <summary>
        /// Shared by this class and every criterion writer it creates, so all changes gather in one
        /// context.
        /// </summary>
        DataBaseEntities _db;

        /// <summary>
        /// Classe que efetua a gravação de Regras de Atribuição para Tabelas de Preços
        /// </summary>
        /// <param name="db">Conexão a ser utilizada</param>
        public GravarRegrasAtribuicaoTabelasPrecos(DataBaseEntities db = null)
        {
            // Without a context from the caller a private one is made; passing one lets the caller
            // combine this save with its other pending changes.
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Método responsável pela gravação de regras de atribuição para tabelas de preços
        /// </summary>
        /// <param name="mvRegraAtribuicaoTabelasPrecos">MV das Regras de Atribuições de Tabelas de Preços a ser gravado</param>
        /// <param name="persisteEntidade">True para salvar no banco imediatamente</param>
        ///  <returns></returns>
        public TAB_RegrasAtribuicaoTabelasPreco Gravar(MV_RegraAtribuicaoTabelasPrecos mvRegraAtribuicaoTabelasPrecos, bool persisteEntidade)
        {
            try
            {
                TAB_RegrasAtribuicaoTabelasPreco RegrasAtribuicaoTabelasPrecos = null;
                TipoDeValidacao TipoValidacao = TipoDeValidacao.Incluir;

                // Cod greater than zero means edit; zero or negative means insert. The same test
                // is repeated for the attach step and for each removal of old child rows.
                if (mvRegraAtribuicaoTabelasPrecos.Cod > 0)
                {
                    // A missing row on edit is a business error, not a silent insert.
                    RegrasAtribuicaoTabelasPrecos = _db.TAB_RegrasAtribuicaoTabelasPreco.Find(mvRegraAtribuicaoTabelasPrecos.Cod);
                    if (RegrasAtribuicaoTabelasPrecos == null)
                        throw new RegraDeNegocioException("Regra não encontrada para ser editada.");

                    // Edit rules replace the default Incluir for the Validar call below.
                    TipoValidacao = TipoDeValidacao.Editar;
                }
                else
                {
                    RegrasAtribuicaoTabelasPrecos = new TAB_RegrasAtribuicaoTabelasPreco();
                }

                // Only these two scalar fields come from the view model; DescricaoRegra and the
                // text summaries are not written.
                RegrasAtribuicaoTabelasPrecos.TipoPessoa = mvRegraAtribuicaoTabelasPrecos.TipoPessoa;
                RegrasAtribuicaoTabelasPrecos.Descricao = mvRegraAtribuicaoTabelasPrecos.Descricao;

                // On insert the new entity is not yet in the context when Validar runs, so a
                // failure leaves nothing of this rule added.
                RegrasAtribuicaoTabelasPrecos.Validar(TipoValidacao, _db);

                // Marking the loaded row Modified flags all its scalar columns for update; a new
                // row is added instead so the children below can point to it before it is saved.
                if (mvRegraAtribuicaoTabelasPrecos.Cod > 0)
                    _db.Entry(RegrasAtribuicaoTabelasPrecos).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_RegrasAtribuicaoTabelasPreco.Add(RegrasAtribuicaoTabelasPrecos);

                // Replacement happens only for a non-empty list: editing with an empty client list
                // keeps the rule's stored client rows as they were.
                if (mvRegraAtribuicaoTabelasPrecos.RegrasAtribuicaoTabelasPrecoClientes.Count > 0)
                {
                    // On edit every existing client row of this rule is removed before the new set
                    // is added, so the list sent replaces the old one entirely rather than merging
                    // with it.
                    if (mvRegraAtribuicaoTabelasPrecos.Cod > 0)
                        _db.TAB_RegrasAtribuicaoTabelasPrecoClientes.RemoveRange(RegrasAtribuicaoTabelasPrecos.TAB_RegrasAtribuicaoTabelasPrecoClientes);


                    foreach (MV_RegrasAtribuicaoTabelasPrecoClientes regrasAtribuicaoTabelasPrecoClientes in mvRegraAtribuicaoTabelasPrecos.RegrasAtribuicaoTabelasPrecoClientes)
                    {
                        // Linking the item to the parent entity (new or loaded) before calling the
                        // writer ties the resulting row to this rule.
                        regrasAtribuicaoTabelasPrecoClientes.TAB_RegrasAtribuicaoTabelasPreco = RegrasAtribuicaoTabelasPrecos;
                        // A fresh writer on the same context with persist false only builds the
                        // entity; nothing reaches the database here.
                        var _regrasAtribuicaoTabelasPrecoClientes = new GravarRegrasAtribuicaoTabelasPrecoClientes(_db).Gravar(regrasAtribuicaoTabelasPrecoClientes, false);

                        // The writer's result is added here, so the child row becomes pending in
                        // the shared context.
                        _db.TAB_RegrasAtribuicaoTabelasPrecoClientes.Add(_regrasAtribuicaoTabelasPrecoClientes);
                    }
                }
                // Same replace-when-non-empty pattern for states: an empty list on edit keeps the
                // stored states.
                if (mvRegraAtribuicaoTabelasPrecos.RegrasAtribuicaoTabelasPrecoUF.Count > 0)
                {
                    if (mvRegraAtribuicaoTabelasPrecos.Cod > 0)
                        _db.TAB_RegrasAtribuicaoTabelasPrecoUF.RemoveRange(RegrasAtribuicaoTabelasPrecos.TAB_RegrasAtribuicaoTabelasPrecoUF);


                    foreach (MV_RegrasAtribuicaoTabelasPrecosUF regrasAtribuicaoTabelasPrecosUF in mvRegraAtribuicaoTabelasPrecos.RegrasAtribuicaoTabelasPrecoUF)
                    {
                        regrasAtribuicaoTabelasPrecosUF.TAB_RegrasAtribuicaoTabelasPreco = RegrasAtribuicaoTabelasPrecos;
                        var _regrasAtribuicaoTabelasPrecosUF = new GravarRegrasAtribuicaoTabelasPrecosUF(_db).Gravar(regrasAtribuicaoTabelasPrecosUF, false);

                        _db.TAB_RegrasAtribuicaoTabelasPrecoUF.Add(_regrasAtribuicaoTabelasPrecosUF);
                    }
                }
                // Same pattern for fiscal activity: old rows are removed only on edit and only
                // when new items are sent.
                if (mvRegraAtribuicaoTabelasPrecos.RegrasAtribuicaoTabelasPrecoAtividadeFiscal.Count > 0)
                {
                    if (mvRegraAtribuicaoTabelasPrecos.Cod > 0)
                        _db.TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal.RemoveRange(RegrasAtribuicaoTabelasPrecos.TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal);

                    foreach (MV_RegrasAtribuicaoTabelasPrecoAtividadeFiscal regrasAtribuicaoTabelasPrecoAtividadeFiscal in mvRegraAtribuicaoTabelasPrecos.RegrasAtribuicaoTabelasPrecoAtividadeFiscal)
                    {
                        regrasAtribuicaoTabelasPrecoAtividadeFiscal.TAB_RegrasAtribuicaoTabelasPreco = RegrasAtribuicaoTabelasPrecos;
                        var _regrasAtribuicaoTabelasPrecoAtividadeFiscal = new GravarRegrasAtribuicaoTabelasPrecoAtividadeFiscal(_db).Gravar(regrasAtribuicaoTabelasPrecoAtividadeFiscal, false);

                        _db.TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal.Add(_regrasAtribuicaoTabelasPrecoAtividadeFiscal);
                    }
                }
                // Same pattern for client category.
                if (mvRegraAtribuicaoTabelasPrecos.RegrasAtribuicaoTabelasPrecoCategoriaCliente.Count > 0)
                {
                    if (mvRegraAtribuicaoTabelasPrecos.Cod > 0)
                        _db.TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente.RemoveRange(RegrasAtribuicaoTabelasPrecos.TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente);


                    foreach (MV_RegrasAtribuicaoTabelasPrecoCategoriaCliente regrasAtribuicaoTabelasPrecoCategoriaCliente in mvRegraAtribuicaoTabelasPrecos.RegrasAtribuicaoTabelasPrecoCategoriaCliente)
                    {
                        regrasAtribuicaoTabelasPrecoCategoriaCliente.TAB_RegrasAtribuicaoTabelasPreco = RegrasAtribuicaoTabelasPrecos;
                        var _regrasAtribuicaoTabelasPrecoCategoriaCliente = new GravarRegrasAtribuicaoTabelasPrecoCategoriaCliente(_db).Gravar(regrasAtribuicaoTabelasPrecoCategoriaCliente, false);

                        _db.TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente.Add(_regrasAtribuicaoTabelasPrecoCategoriaCliente);
                    }
                }

                // Same pattern for client situation.
                if (mvRegraAtribuicaoTabelasPrecos.RegrasAtribuicaoTabelasPrecoSituacao.Count > 0)
                {
                    if (mvRegraAtribuicaoTabelasPrecos.Cod > 0)
                        _db.TAB_RegrasAtribuicaoTabelasPrecoSituacao.RemoveRange(RegrasAtribuicaoTabelasPrecos.TAB_RegrasAtribuicaoTabelasPrecoSituacao);


                    foreach (MV_RegrasAtribuicaoTabelasPrecoSituacao regrasAtribuicaoTabelasPrecoSituacao in mvRegraAtribuicaoTabelasPrecos.RegrasAtribuicaoTabelasPrecoSituacao)
                    {
                        regrasAtribuicaoTabelasPrecoSituacao.TAB_RegrasAtribuicaoTabelasPreco = RegrasAtribuicaoTabelasPrecos;
                        var _regrasAtribuicaoTabelasPrecoSituacao = new GravarRegrasAtribuicaoTabelasPrecoSituacao(_db).Gravar(regrasAtribuicaoTabelasPrecoSituacao, false);

                        _db.TAB_RegrasAtribuicaoTabelasPrecoSituacao.Add(_regrasAtribuicaoTabelasPrecoSituacao);
                    }
                }

                // Same pattern for price types, the last criterion; these rows give the price
                // table codes that RetornaSqlRegras selects.
                if (mvRegraAtribuicaoTabelasPrecos.RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.Count > 0)
                {
                    if (mvRegraAtribuicaoTabelasPrecos.Cod > 0)
                        _db.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.RemoveRange(RegrasAtribuicaoTabelasPrecos.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos);


                    foreach (MV_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos regrasAtribuicaoTabelasPrecoProdutosPrecosTipos in mvRegraAtribuicaoTabelasPrecos.RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos)
                    {
                        regrasAtribuicaoTabelasPrecoProdutosPrecosTipos.TAB_RegrasAtribuicaoTabelasPreco = RegrasAtribuicaoTabelasPrecos;
                        var _regrasAtribuicaoTabelasPrecoProdutosPrecosTipos = new GravarRegrasAtribuicaoTabelasPrecoProdutosPrecosTipos(_db).Gravar(regrasAtribuicaoTabelasPrecoProdutosPrecosTipos, false);

                        _db.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.Add(_regrasAtribuicaoTabelasPrecoProdutosPrecosTipos);
                    }
                }
                // With persist false, the parent and every child change stay pending in _db for
                // the caller to save.
                if (persisteEntidade)
                    _db.SaveChanges();

                // The returned entity is the one tracked by _db, whether it was loaded for edit or
                // created for insert.
                return RegrasAtribuicaoTabelasPrecos;
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business exceptions are caught, rethrown with the same message and the
                // original as inner exception; any other exception, such as one from SaveChanges,
                // passes through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

    }
}
