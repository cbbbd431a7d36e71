/*
 * Tracks the progress of a long task in application state, which every session shares, under a key
 * built from a per-run identifier. GeraGuidSessao makes the identifier, AtualizaStatusProgresso
 * stores the status, RetornaStatusProgresso reads it and LimpaStatusProgresso deletes it.
 */
using System;
using System.Text;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes
{
    public static class ProgressBar
    {
        [Serializable]
        public class StatusProgresso
        {
            public StatusProgresso()
            {
                Log = new StringBuilder();
            }

            public decimal Percentual { get; set; }
            public string Mensagem { get; set; }
            public string StatusAtual { get; set; }
            public StringBuilder Log { get; set; }
        }

        public static string GeraGuidSessao(int codUsuario)
        {
            var guid = $"{Guid.NewGuid().ToString()}{new Random().Next()}";
            // The identifier is a new GUID followed by a random integer, then an underscore and
            // the user code.
            return $"{guid}_{codUsuario}";
        }

        public static StatusProgresso RetornaStatusProgresso(string guidSessao, HttpContext contexto)
        {
            var statusProgresso = contexto.Application[guidSessao + "_StatusProgresso"] as StatusProgresso;

            // When no entry exists, a fresh empty status is returned but not stored.
            return statusProgresso ?? new StatusProgresso();
        }

        public static void AtualizaStatusProgresso(string guidSessao,
            StatusProgresso statusProgresso, HttpContext contexto)
        {
            contexto.Application[guidSessao + "_StatusProgresso"] = statusProgresso;
        }

        public static void LimpaStatusProgresso(string guidSessao, HttpContext contexto)
        {
            contexto.Application.Remove(guidSessao + "_StatusProgresso");
        }
    }
}
