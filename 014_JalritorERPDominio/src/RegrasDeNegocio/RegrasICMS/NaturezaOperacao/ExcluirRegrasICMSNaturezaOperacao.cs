/*
 * Removes nature-of-operation links from ICMS rules by key. Each link is looked up, validated for
 * exclusion and marked deleted on the context, and saving is optional.
 */
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NaturezaOperacao
{
    public class ExcluirRegrasICMSNaturezaOperacao
    {
        DataBaseEntities _db;

        /// <summary>
        /// A supplied context is reused, so removals join that caller's pending changes. Without
        /// one, the class creates and uses its own context.
        /// </summary>
        public ExcluirRegrasICMSNaturezaOperacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codRegrasICMSNaturezaOperacao, bool persisteEntidade = true)
        {
            var regrasICMSNaturezaOperacao = _db.TAB_RegrasICMSNaturezaOperacao.Find(codRegrasICMSNaturezaOperacao);
            if (regrasICMSNaturezaOperacao == null)
                throw new RegraDeNegocioException("Não foi possível remover, natureza de operação da regra ICMS não encontrada");

            regrasICMSNaturezaOperacao.Validar(TipoDeValidacao.EXCLUIR, _db);

            _db.TAB_RegrasICMSNaturezaOperacao.Remove(regrasICMSNaturezaOperacao);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void Excluir(List<int> codRegrasICMSNaturezaOperacao, bool persisteEntidade = true)
        {
            // Each key is removed without saving, and the list is committed by one SaveChanges. An
            // empty list still calls SaveChanges for whatever the context already holds.
            foreach (var cod in codRegrasICMSNaturezaOperacao)
            {
                Excluir(cod, false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
