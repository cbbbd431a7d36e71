/*
 * Wraps the EpsonSat.dll native library behind the Sat base type. Four static P/Invoke bindings
 * declare the library's cdecl exports, and four overrides forward to them. The sale and
 * cancellation overrides take the session number and payload from the request object and add the
 * codigoAtivacao value inherited from Sat. The signature override passes its own arguments
 * straight through. Each native result comes back as a pointer-sized nint and is returned
 * untouched.
 */
using System.Runtime.InteropServices;
using Jalritor.SAT.Entidades;
using Jalritor.SAT.Product;

namespace Jalritor.SAT.ConcreteProduct
{
    public class Epson : Sat
    {
        /// <summary>
        /// MarshalAs LPStr on each string parameter overrides CharSet.Unicode, so these strings
        /// reach the library as ANSI char pointers, not UTF-16.
        /// </summary>
        [DllImport("EpsonSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern nint EnviarDadosVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        [DllImport("EpsonSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern nint CancelarUltimaVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string chave, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        [DllImport("EpsonSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern nint ConsultarSAT(int numeroSessao);

        [DllImport("EpsonSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern nint AssociarAssinatura(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string CNPJvalue, [MarshalAs(UnmanagedType.LPStr)] string assinaturaCNPJs);

        public override nint EnviarVenda(DadosVenda venda)
        {
            try
            {
                // The activation code comes from the base class, not from DadosVenda; only the
                // session number and XML are read from the request.
                return EnviarDadosVenda(venda.NumeroSessao, codigoAtivacao, venda.Xml);
            }
            catch (System.Exception)
            {
                // Any managed exception raised by the call, such as a missing DLL or entry point,
                // is replaced by this generic one, and the original is not attached as the inner
                // exception.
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
                // Unlike the sale and cancellation wrappers, this one uses the caller's
                // codigoDeAtivacao argument rather than the inherited value.
                return AssociarAssinatura(numeroSessao, codigoDeAtivacao, CNPJvalue, assinaturaCNPJs);
            }
            catch (System.Exception)
            {
                throw new System.Exception("Falha ao tentar comunicação com o SAT.");
            }
        }
    }
}
