/*
 * Adapts the TelematicaSat.dll native library to the Sat base type. Four static P/Invoke
 * declarations bind its cdecl exports, and four overrides call them. Sending and cancelling read
 * the session number, key and XML from the request objects and supply the codigoAtivacao value
 * inherited from Sat. Signature association forwards all of its own arguments. The nint each
 * export returns is handed back to the caller unchanged.
 */
using System.Runtime.InteropServices;
using Jalritor.SAT.Entidades;
using Jalritor.SAT.Product;

namespace Jalritor.SAT.ConcreteProduct
{
    public class Telematica : Sat
    {
        /// <summary>
        /// The per-parameter MarshalAs LPStr takes precedence over CharSet.Unicode, so every string
        /// is passed to the library as a single-byte ANSI pointer.
        /// </summary>
        [DllImport("TelematicaSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern nint EnviarDadosVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        [DllImport("TelematicaSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern nint CancelarUltimaVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string chave, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        [DllImport("TelematicaSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern nint ConsultarSAT(int numeroSessao);

        [DllImport("TelematicaSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern nint AssociarAssinatura(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string CNPJvalue, [MarshalAs(UnmanagedType.LPStr)] string assinaturaCNPJs);

        public override nint EnviarVenda(DadosVenda venda)
        {
            try
            {
                // Only Xml and NumeroSessao are taken from the request; the activation code is the
                // instance value from the base class.
                return EnviarDadosVenda(venda.NumeroSessao, codigoAtivacao, venda.Xml);
            }
            catch (System.Exception)
            {
                // Whatever managed exception the call throws, for example when the DLL or export
                // cannot be loaded, is swapped for this message-only exception, and the original
                // is lost.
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
                // The activation code here is the argument passed in, not the inherited
                // codigoAtivacao used by the other wrappers.
                return AssociarAssinatura(numeroSessao, codigoDeAtivacao, CNPJvalue, assinaturaCNPJs);
            }
            catch (System.Exception)
            {
                throw new System.Exception("Falha ao tentar comunicação com o SAT.");
            }
        }
    }
}
