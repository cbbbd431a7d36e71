/*
 * Saves the UN number and risk classification data of an agrochemical product, and attaches
 * emergency-sheet files to it. All work goes through one DataBaseEntities context, which is either
 * passed in or created here. Gravar copies the input onto a new or found TAB_ProdutosAgrotoxicos
 * row, validates it and queues it for insert or update. On insert it also queues the product's
 * state integrations through GravarProdutosIntegracoes on the same context. The public
 * GravarFichaEmergencia overloads require the row to exist, write the file into the client's
 * folder and, only when that file is found on disk, record it through the private overload.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.IntegracoesEstaduais;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.IO;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos
{
    public class GravarProdutoAgrotoxico
    {
        /// <summary>
        /// Shared by every call on this instance: rows found, added or marked here stay pending in
        /// it until a SaveChanges on it runs, so callers can batch several steps by passing
        /// persisteEntidade false.
        /// </summary>
        private DataBaseEntities _db;
        public GravarProdutoAgrotoxico(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;            
        }
		
        /// <summary>
        /// When Cod is positive but no row has that key, a new row is created and treated as an
        /// insert instead of raising an error. For example, Cod 0 inserts; Cod 15 with an existing
        /// row updates it; Cod 15 with no row inserts a row that carries Cod 15, because Cod is
        /// copied below in every case.
        /// </summary>
        public TAB_ProdutosAgrotoxicos Gravar(ProdutoAgrotoxico produtoAgrotoxico, bool persisteEntidade)
        {
			try
			{
				var TipoValidacao = TipoDeValidacao.Insert;
				var tabProdutosAgrotoxicos = new TAB_ProdutosAgrotoxicos();
				if (produtoAgrotoxico.Cod > 0)
				{
                    tabProdutosAgrotoxicos = _db.TAB_ProdutosAgrotoxicos.Find(produtoAgrotoxico.Cod);
					if (tabProdutosAgrotoxicos == null)
						tabProdutosAgrotoxicos = new TAB_ProdutosAgrotoxicos();
					else
						TipoValidacao = TipoDeValidacao.Update;
				}

				tabProdutosAgrotoxicos.Cod = produtoAgrotoxico.Cod;
				tabProdutosAgrotoxicos.NumeroONU = produtoAgrotoxico.NumeroONU;
				tabProdutosAgrotoxicos.ClassificacaoToxicologica = produtoAgrotoxico.ClassificacaoToxicologica;
				tabProdutosAgrotoxicos.ClasseRisco = produtoAgrotoxico.ClasseRisco;
				tabProdutosAgrotoxicos.SubClasse = produtoAgrotoxico.SubClasse;
				tabProdutosAgrotoxicos.GrupoEmbalagens = produtoAgrotoxico.GrupoEmbalagens;
				tabProdutosAgrotoxicos.Complemento = produtoAgrotoxico.Complemento;
				tabProdutosAgrotoxicos.DescricaoOnu = produtoAgrotoxico.DescricaoOnu;
				tabProdutosAgrotoxicos.QuantidadeEmbalagensLimitada = produtoAgrotoxico.QuantidadeEmbalagensLimitada;
				

				// Validation runs before the row is added to the context, so on an insert a
				// validation failure leaves nothing added.
				tabProdutosAgrotoxicos.Validar(TipoValidacao, _db);

				// An update marks the whole entity Modified, so every mapped column is written,
				// not only the ones copied above.
				if (TipoValidacao == TipoDeValidacao.Update)
                    _db.Entry(tabProdutosAgrotoxicos).State = EntityState.Modified;
				else
                    _db.TAB_ProdutosAgrotoxicos.Add(tabProdutosAgrotoxicos);

				// Integrations are queued only on insert; on update the ProdutosIntegracoes list
				// is ignored. Each one is saved with persistence off, so it reaches the database
				// in the same SaveChanges as the product row.
				if (TipoValidacao == TipoDeValidacao.Insert && produtoAgrotoxico.ProdutosIntegracoes != null && produtoAgrotoxico.ProdutosIntegracoes.Count > 0)
				{
					var regra = new GravarProdutosIntegracoes(_db);
					foreach (var integracao in produtoAgrotoxico.ProdutosIntegracoes)
					{
						// The integration's product key is overwritten with the input's Cod,
						// whatever the item carried before.
						integracao.CodProdutos = produtoAgrotoxico.Cod;
						regra.Gravar(integracao, false);
					}
				}

				if (persisteEntidade)
                    _db.SaveChanges();
				
				return tabProdutosAgrotoxicos;
			}
			catch (RegraDeNegocioException ex)
			{
				// Business-rule errors are rethrown as a new RegraDeNegocioException with the same
				// message and the original as inner exception; other exception types pass through
				// unchanged.
				throw new RegraDeNegocioException(ex.Message, ex);
			}
        }

        /// <summary>
        /// Throws when no row has this cod. The record is updated only if the saved file exists at
        /// the mapped folder joined with the name SalvarArquivo returns; otherwise nothing changes
        /// and no error is raised.
        /// </summary>
        public void GravarFichaEmergencia(int cod, ArquivosHelper.Arquivo arquivo, DateTime dataArquivo, bool persisteEntidade)
        {
            TAB_ProdutosAgrotoxicos tabProdutosAgrotoxicos = _db.TAB_ProdutosAgrotoxicos.Find(cod);
            if(tabProdutosAgrotoxicos == null)
                throw new RegraDeNegocioException("Os dados do agrotóxico precisam estar gravados para ser adicionado um arquivo de ficha de emergência.");

            var path = new PathCliente(_db.SessionUser.CodigoCliente).ProdutoAgrotoxicoFichaEmergenciaFolder(cod);

            var nomeArquivo = ArquivosHelper.SalvarArquivo(arquivo.ArquivoPostado, path, "");
            // HttpContext.Current is used to map the virtual folder to a disk path, so this step
            // needs an active HTTP request.
            if (File.Exists(HttpContext.Current.Request.MapPath(path) + nomeArquivo))
                GravarFichaEmergencia(tabProdutosAgrotoxicos, nomeArquivo, dataArquivo, persisteEntidade);
        }

        /// <summary>
        /// Same flow for raw bytes: the content is Base64-encoded for the SalvarArquivo overload
        /// that takes a file name, and the name that call returns replaces the one passed in.
        /// </summary>
        public void GravarFichaEmergencia(int cod, byte[] arquivo, string nomeArquivo, DateTime dataArquivo, bool persisteEntidade)
        {
            TAB_ProdutosAgrotoxicos tabProdutosAgrotoxicos = _db.TAB_ProdutosAgrotoxicos.Find(cod);
            if (tabProdutosAgrotoxicos == null)
                throw new RegraDeNegocioException("Os dados do agrotóxico precisam estar gravados para ser adicionado um arquivo de ficha de emergência.");

            var path = new PathCliente(_db.SessionUser.CodigoCliente).ProdutoAgrotoxicoFichaEmergenciaFolder(cod);

            nomeArquivo = ArquivosHelper.SalvarArquivo(Convert.ToBase64String(arquivo), path, nomeArquivo, string.Empty);
            if (File.Exists(HttpContext.Current.Request.MapPath(path) + nomeArquivo))
                GravarFichaEmergencia(tabProdutosAgrotoxicos, nomeArquivo, dataArquivo, persisteEntidade);
        }

        /// <summary>
        /// Records the file name, the active user's code and the file date on the row, and stamps
        /// the parent product's last-change date.
        /// </summary>
        private void GravarFichaEmergencia(TAB_ProdutosAgrotoxicos tabProdutosAgrotoxicos, string nomeArquivo, DateTime dataArquivo, bool persisteEntidade)
        {
            tabProdutosAgrotoxicos.ArquivoFichaEmergencia = nomeArquivo;
            tabProdutosAgrotoxicos.CodUsuarios = _db.UsuarioAtivo.Cod;
            tabProdutosAgrotoxicos.DataArquivoFichaEmergencia = dataArquivo;

            // For entries not in the Added state, the three columns are flagged modified
            // explicitly, so they are written even when their values did not change; an Added row
            // is inserted with all its values anyway.
            if (_db.Entry(tabProdutosAgrotoxicos).State != EntityState.Added)
            {
                if (!_db.Entry(tabProdutosAgrotoxicos).Property(x => x.ArquivoFichaEmergencia).IsModified)
                    _db.Entry(tabProdutosAgrotoxicos).Property(x => x.ArquivoFichaEmergencia).IsModified = true;

                if (!_db.Entry(tabProdutosAgrotoxicos).Property(x => x.CodUsuarios).IsModified)
                    _db.Entry(tabProdutosAgrotoxicos).Property(x => x.CodUsuarios).IsModified = true;

                if (!_db.Entry(tabProdutosAgrotoxicos).Property(x => x.DataArquivoFichaEmergencia).IsModified)
                    _db.Entry(tabProdutosAgrotoxicos).Property(x => x.DataArquivoFichaEmergencia).IsModified = true; 
            }

            //ao alterar a ficha de emergência, atualizar a data de última alteração
            tabProdutosAgrotoxicos.TAB_Produtos.DataUltimaAlteracao = DateTime.Now;

            // TAB_Produtos must be non-null here, because line above dereferences it; the flag
            // forces DataUltimaAlteracao into the product's UPDATE.
            if (!_db.Entry(tabProdutosAgrotoxicos.TAB_Produtos).Property(x => x.DataUltimaAlteracao).IsModified)
                _db.Entry(tabProdutosAgrotoxicos.TAB_Produtos).Property(x => x.DataUltimaAlteracao).IsModified = true;


            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
