/*
 * Binds the UranoSat.dll native library to the Sat base type through four static cdecl P/Invoke
 * declarations and four matching overrides. Sale and cancellation calls combine fields of the
 * request objects with the codigoAtivacao value inherited from Sat. The signature call relays its
 * parameters as given. Every override returns the library's pointer-sized nint result as is and
 * converts a managed failure during the call into a generic exception with a fixed message.
 */
using System.Runtime.InteropServices;
using Jalritor.SAT.Entidades;
using Jalritor.SAT.Product;

namespace Jalritor.SAT.ConcreteProduct
{
    public class Urano : Sat
    {
        /// <summary>
        /// Strings are marshalled as LPStr, which overrides the Unicode CharSet, so the library
        /// receives ANSI char pointers.
        /// </summary>
        [DllImport("UranoSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern nint EnviarDadosVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        [DllImport("UranoSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern nint CancelarUltimaVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string chave, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        [DllImport("UranoSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern nint ConsultarSAT(int numeroSessao);

        [DllImport("UranoSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern nint AssociarAssinatura(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string CNPJvalue, [MarshalAs(UnmanagedType.LPStr)] string assinaturaCNPJs);

        public override nint EnviarVenda(DadosVenda venda)
        {
            try
            {
                // The session number and XML come from DadosVenda, while the activation code comes
                // from the inherited member.
                return EnviarDadosVenda(venda.NumeroSessao, codigoAtivacao, venda.Xml);
            }
            catch (System.Exception)
            {
                // A managed failure such as a missing DLL or entry point is rethrown as this plain
                // exception without the original as its inner exception.
                throw new System.Exception("Falha ao tentar enviar o CFe.");
            }
        }

        public override nint CancelarVenda(DadosCancelamento cancelamento)
        {
            try
            {
                return CancelarUltimaVenda(cancelamento.NumeroSessao, codigoAtivacao, cancelamento.Chave, cancelamento.Xml);
            }
            catch (System.Exception)
            {
                throw new System.Exception("Falha ao tentar cancelar o CFe.");
            }
        }

        public override nint ConsultarStatusSat(int sessao)
        {
            try
            {
                return ConsultarSAT(sessao);
            }
            catch (System.Exception)
            {
                throw new System.Exception("Falha ao tentar comunicação com o SAT.");
            }
        }

        public override nint AssociarAssinaturaSAT(int numeroSessao, string codigoDeAtivacao, string CNPJvalue, string assinaturaCNPJs)
        {
            try
            {
                // This wrapper relies on the codigoDeAtivacao parameter and does not read the
                // inherited activation code.
                return AssociarAssinatura(numeroSessao, codigoDeAtivacao, CNPJvalue, assinaturaCNPJs);
            }
            catch (System.Exception)
            {
                throw new System.Exception("Falha ao tentar comunicação com o SAT.");
            }
        }
    }
}
