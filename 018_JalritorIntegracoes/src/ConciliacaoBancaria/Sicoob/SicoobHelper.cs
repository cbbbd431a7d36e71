/*
 * Turns any failure into a thrown Exception: the bank's JSON error field becomes the message when
 * present, and the raw text is used otherwise.
 */
using System;
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ConciliacaoBancaria.Sicoob.Model;

namespace Jalritor.Integracoes.ConciliacaoBancaria.Sicoob
{
    internal class SicoobHelper
    {
        public static void TrataErro(Exception exception)
        {
            TrataErro(exception.Message);
        }

        public static void TrataErro(string exception)
        {
            Erro erro;
            try
            {
                // Text that does not deserialize as Erro throws here, and the raw text becomes the
                // message.
                erro = JsonHelper.DeserializeObject<Erro>(exception);
            }
            catch
            {
                throw new Exception(exception);
            }
            throw new Exception(erro?.error ?? exception);
        }
    }
}
