/*
 * Builds the PIX integration configuration for one bank. Carregar works out which company the bank
 * belongs to and throws a business-rule exception when there is none. It then gives that company
 * and this database context to the PIX integration, which receives the configuration object by
 * reference.
 */
using System;
using System.Linq;
using Jalritor.Integracoes.Bancos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Webhooks
{
    public class Configuracao
    {
        Repositorio.DataBaseEntities _db;
        public Configuracao(Repositorio.DataBaseEntities db = null)
        {
            if (db == null)
                _db = new Repositorio.DataBaseEntities();
            else
                _db = db;
        }

        public Jalritor.Integracoes.Bancos.Entidades.Configuracao Carregar(int codBanco)
        {
            var configuracaoBancoSicrediExemplo = new Jalritor.Integracoes.Bancos.Entidades.Configuracao();

            //empresas cadastradas ERP
            var empresasCadastradas = _db.TAB_Empresas.Where(x => x.Ativo).Select(x => x.Cod).ToList();

            var banco = _db.TAB_Bancos.Where(ban => ban.Cod == codBanco)
                .Select(ban => new
                {
                    ban.Cod,
                    CodEmpresas = (ban.CodEmpresas == 0) ? ban.TAB_BancosEmpresas
                        .Where(x => x.CodBancos == codBanco && empresasCadastradas.Contains(x.CodEmpresas ?? 0))
                        .Select(y => y.CodEmpresas)
                        .FirstOrDefault() ?? 0 : ban.CodEmpresas,
                    ban.Descricao
                }).FirstOrDefault();

            if (banco == null || banco.CodEmpresas == 0)
            {
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(string.Format(
                    "Empresa padrão não selecionada para o banco {0} - {1}",
                    banco?.Cod ?? codBanco,
                    banco?.Descricao));
            }

            new Jalritor.ERP.Dominio.Integracoes.Pix.Integracao(Evvavex.Util.ConversorHelper.Int(banco.CodEmpresas), this._db)
                .CarregaConfiguracaoPix(ref configuracaoBancoSicrediExemplo, 0, codBanco, Enumerados.Origem.Outros);

            return configuracaoBancoSicrediExemplo;
        }
    }
}
