using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAuditoria;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio
{
    /// <summary>
    /// Writes the audit trail (TAB_Auditoria): what was done, to which object and key, by which
    /// user, when and from which address. The entry goes to the context's audit database when one
    /// is set (db.Auditoria), else to the context itself, and is saved with the context's next
    /// SaveChanges unless asked to save at once.
    /// </summary>
    public class Auditoria
    {
        public enum Acao
        {
            Incluiu,
            Alterou,
            Excluiu,
            Sistema,
            ReceberArquivo,
            InclusaoImportacaoRetornoPagamento,
            ExclusaoImportacaoRetornoPagamento
        }

        private readonly DataBaseEntities _db;

        public Auditoria(DataBaseEntities db)
        {
            _db = db;
        }

        public void Gravar(Acao acao, string texto, string objeto, string chave, string pagina = "", bool salvar = false)
        {
            var registro = new TAB_Auditoria
            {
                Acao = Limitar(acao.ToString(), 15),
                Texto = Limitar(texto, 2000),
                Objeto = Limitar(objeto, 100),
                Chave = Limitar(chave, 30),
                Pagina = Limitar(pagina, 100),
                CodUsuarios = _db.CodUsuarioAuditoria(),
                Data = DateTime.Now,
                IP = Limitar(EnderecoRequisicao(), 20)
            };

            if (_db.Auditoria != null)
            {
                _db.Auditoria.TAB_Auditoria.Add(registro);
                if (salvar)
                    _db.Auditoria.SaveChanges();
            }
            else
            {
                _db.Set<TAB_Auditoria>().Add(registro);
                if (salvar)
                    _db.SaveChanges();
            }
        }

        /// <summary>
        /// Records an update by comparing the stored row with the new one: one "Alterou" entry
        /// listing each plain field whose value changed ("Campo: antes -> depois"), keyed by Cod.
        /// Nothing is written when no field changed.
        /// </summary>
        public void Gravar<T>(T anterior, T atual, DataBaseEntities db, string objeto = null) where T : class
        {
            var alteracoes = new List<string>();
            foreach (var propriedade in typeof(T).GetProperties().Where(p => p.CanRead && p.GetIndexParameters().Length == 0 && CampoSimples(p.PropertyType)))
            {
                var antes = anterior == null ? null : propriedade.GetValue(anterior);
                var depois = propriedade.GetValue(atual);
                if (!Equals(antes, depois))
                    alteracoes.Add(string.Format("{0}: {1} -> {2}", propriedade.Name, antes, depois));
            }

            if (alteracoes.Count == 0)
                return;

            objeto = objeto ?? typeof(T).Name.Replace("TAB_", string.Empty);
            var chave = typeof(T).GetProperty("Cod")?.GetValue(atual)?.ToString() ?? string.Empty;

            new Auditoria(db ?? _db).Gravar(Acao.Alterou, string.Format("Alterou {0}. [{1}] {2}", objeto, chave, string.Join("; ", alteracoes)), objeto, chave);
        }

        private static bool CampoSimples(Type tipo)
        {
            tipo = Nullable.GetUnderlyingType(tipo) ?? tipo;
            return tipo.IsPrimitive || tipo.IsEnum || tipo == typeof(string) || tipo == typeof(decimal) || tipo == typeof(DateTime) || tipo == typeof(TimeSpan) || tipo == typeof(Guid);
        }

        private static string EnderecoRequisicao()
        {
            try
            {
                return HttpContext.Current?.Request?.UserHostAddress ?? string.Empty;
            }
            catch (HttpException)
            {
                return string.Empty;
            }
        }

        private static string Limitar(string valor, int tamanho)
        {
            if (valor == null) return string.Empty;
            return valor.Length > tamanho ? valor.Substring(0, tamanho) : valor;
        }
    }
}
