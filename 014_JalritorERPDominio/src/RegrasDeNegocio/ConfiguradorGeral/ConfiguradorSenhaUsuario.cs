/*
 * Checks a password against the minimum counts configured in _db.ConfSenhaUsuario and builds the
 * message that lists them. ValidarSenha tests length, symbols, upper-case letters and digits in
 * that order and throws at the first shortfall. The exception always carries the full message from
 * MontaMensagemSenha, not one naming the failed rule. A null context makes the class open its own
 * DataBaseEntities.
 */
using System;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral
{
    public class ConfiguradorSenhaUsuario
    {
        private readonly DataBaseEntities _db;

        public ConfiguradorSenhaUsuario(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void ValidarSenha(string senha)
        {
            // A null senha fails on Length before any rule is checked.
            if (_db.ConfSenhaUsuario.QuantidadeMinimaCaracteres > senha.Length) throw new RegraDeNegocioException(MontaMensagemSenha());
            // Any character that is neither a digit nor a letter counts as a symbol, spaces
            // included.
            if (_db.ConfSenhaUsuario.QuantidadeMinimaSimbolos > senha.Count(x => !char.IsNumber(x) && !char.IsLetter(x))) throw new RegraDeNegocioException(MontaMensagemSenha());
            if (_db.ConfSenhaUsuario.QuantidadeMinimaCaracteresMaiusculos > senha.Count(char.IsUpper)) throw new RegraDeNegocioException(MontaMensagemSenha());
            if (_db.ConfSenhaUsuario.QuantidadeMinimaCaracteresNumericos > senha.Count(char.IsNumber)) throw new RegraDeNegocioException(MontaMensagemSenha());
        }

        public string MontaMensagemSenha()
        {
            var strMensagem = string.Empty;
            var mensagem = "A senha deve conter no mínimo";
            var caracteres = _db.ConfSenhaUsuario.QuantidadeMinimaCaracteres;
            var simbolos = _db.ConfSenhaUsuario.QuantidadeMinimaSimbolos;
            var maiusculos = _db.ConfSenhaUsuario.QuantidadeMinimaCaracteresMaiusculos;
            var numericos = _db.ConfSenhaUsuario.QuantidadeMinimaCaracteresNumericos;

            // Each clause is added only when its minimum is positive, with a plural s for values
            // above 1.
            if (caracteres > 0) mensagem += string.Format(" {0} caractere", caracteres) + (caracteres > 1 ? "s" : "");
            if (simbolos > 0) mensagem += string.Format(", {0} simbolo", simbolos) + (simbolos > 1 ? "s" : "") + " '!@#$%&*_?'";
            if (maiusculos > 0) mensagem += string.Format(", {0} caractere", maiusculos) + (maiusculos > 1 ? "s" : "") + " maiúsculo" + (maiusculos > 1 ? "s" : "");
            if (numericos > 0) mensagem += string.Format(", {0} caractere", numericos) + (numericos > 1 ? "s" : "") + " numérico" + (numericos > 1 ? "s" : "");

            // The last comma is replaced by e. For example, minimums 8, 1, 0 and 2 give 8
            // caracteres, then 1 simbolo with the symbol list, then e before 2 caracteres
            // numéricos; the upper-case clause is skipped.
            if (mensagem.Contains(","))
            {
                var primeiraParte = mensagem.Substring(0, mensagem.LastIndexOf(","));
                var segundaParte = mensagem.Substring(mensagem.LastIndexOf(",") + 1);
                strMensagem = primeiraParte + " e " + segundaParte;
            }
            else
            {
                strMensagem = mensagem;
            }

            return strMensagem;
        }
    }
}
