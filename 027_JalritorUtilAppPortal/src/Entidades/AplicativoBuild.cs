/*
 * Build record that VerificaVersao.VersoesDisponiveis deserializes from the reply's Objeto. The
 * counts and Confiavel are plain ints.
 */
using System;

namespace Jalritor.Util.AppPortal.Entidades
{
    public class AplicativoBuild
    {
        public string Aplicativo { get; set; }

        public string Versao { get; set; }

        public DateTime Data { get; set; }

        public int AplicativosTiveramAVersao { get; set; }

        public int AplicativosNaVersao { get; set; }

        public int Erros { get; set; }

        public int Confiavel { get; set; }
    }
}
