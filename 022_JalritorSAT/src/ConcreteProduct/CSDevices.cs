/*
 * Maps each Sat operation onto a function exported by CsDeviceSat.dll, through static P/Invoke
 * declarations. The overrides add no logic of their own. They pass the session number, the
 * inherited codigoAtivacao and the XML or key straight through, then return the native IntPtr as
 * is. A native failure of any kind comes back to the caller as a generic Exception, and only its
 * Portuguese text tells the operations apart.
 */
using System;
using System.Runtime.InteropServices;
using Jalritor.SAT.Product;
using Jalritor.SAT.Entidades;

namespace Jalritor.SAT.ConcreteProduct
{
    public class CSDevices : Sat
    {
        /// <summary>
        /// The session number and XML both come from venda. The original exception is discarded, so
        /// callers cannot tell a missing DLL from a device error.
        /// </summary>
        public override IntPtr EnviarVenda(DadosVenda venda)
        {
            try
            {
                return EnviarDadosVenda(venda.NumeroSessao, codigoAtivacao, venda.Xml);
            }
            catch (Exception)
            {
                throw new Exception("Falha ao tentar enviar o CFe.");
            }
        }

        /// <summary>
        /// Forwards the access key in Chave together with the cancellation XML. Any failure
        /// surfaces only as the fixed cancel message.
        /// </summary>
        public override IntPtr CancelarVenda(DadosCancelamento cancelamento)
        {
            try
            {
                return CancelarUltimaVenda(cancelamento.NumeroSessao, codigoAtivacao, cancelamento.Chave, cancelamento.Xml);
            }
            catch (Exception)
            {
                throw new Exception("Falha ao tentar cancelar o CFe.");
            }
        }

        public override IntPtr ConsultarStatusSat(int sessao)
        {
            try
            {
                return ConsultarSAT(sessao);
            }
            catch (Exception)
            {
                throw new Exception("Falha ao tentar comunicação com o SAT.");
            }
        }

        /// <summary>
        /// The activation code comes from the caller here, not from the base-class field.
        /// </summary>
        public override IntPtr AssociarAssinaturaSAT(int numeroSessao, string codigoDeAtivacao, string CNPJvalue, string assinaturaCNPJs)
        {
            try
            {
                return AssociarAssinatura(numeroSessao, codigoDeAtivacao, CNPJvalue, assinaturaCNPJs);
            }
            catch (Exception)
            {
                throw new Exception("Falha ao tentar comunicação com o SAT.");
            }
        }

        /// <summary>
        /// The runtime loads the DLL on the first call. A missing CsDeviceSat.dll therefore
        /// surfaces inside the wrappers and becomes their generic exception. Despite
        /// CharSet.Unicode, LPStr sends each string as ANSI.
        /// </summary>
        [DllImport("CsDeviceSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern IntPtr AssociarAssinatura(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string CNPJvalue, [MarshalAs(UnmanagedType.LPStr)] string assinaturaCNPJs);


        [DllImport("CsDeviceSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern IntPtr EnviarDadosVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        [DllImport("CsDeviceSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern IntPtr CancelarUltimaVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string chave, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        [DllImport("CsDeviceSat.dll", CallingConvention = CallingConvention.Cdecl, CharSet = CharSet.Unicode)]
        public static extern IntPtr ConsultarSAT(int numeroSessao);
    }
}
