/*
 * Copies an MV_Arquivos into a TAB_FinanceiroIntegracoesBancosArquivos row, except Cod, which is
 * not copied. It validates the row for insertion, adds it to the context, and saves at once unless
 * the caller defers.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Arquivos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Enumerados;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Arquivos
{
    public class GravarArquivos
    {
        DataBaseEntities _db;
        public GravarArquivos(DataBaseEntities db) 
        {
            // When passed null, the class creates its own DataBaseEntities context.
            _db = db == null ? new DataBaseEntities() : db;
        }

        public void Gravar(MV_Arquivos arquivo, bool persisteEntidade = true) 
        {
            TAB_FinanceiroIntegracoesBancosArquivos arquivos = new TAB_FinanceiroIntegracoesBancosArquivos();
            arquivos.CodBancos = arquivo.CodBancos;
            arquivos.Descricao = arquivo.Descricao;
            arquivos.Arquivo = arquivo.Arquivo;
            arquivos.DataImportacao = arquivo.DataImportacao;
            arquivos.Validar(TipoDeValidacao.Inserir, _db);

            _db.TAB_FinanceiroIntegracoesBancosArquivos.Add(arquivos);

            // With false, the added row stays pending, so the caller can save it later together
            // with other changes on the same context.
            if (persisteEntidade)
                _db.SaveChanges();
        }

    }
}
