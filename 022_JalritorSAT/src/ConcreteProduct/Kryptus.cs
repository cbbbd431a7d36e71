using Jalritor.SAT.Product;
using System;
using System.Runtime.InteropServices;

namespace Jalritor.SAT.ConcreteProduct
{
    /// <summary>
    /// Binds the shared Sat operations to KryptusSat.dll through static Cdecl imports. The same
    /// entry point names exist in every brand class, and the DLL name alone picks the driver. It is
    /// loaded when a method is first called.
    /// </summary>
    public class Kryptus : Sat
    {
        #region DLL das funcionalidades

        /// <summary>
        /// Envia uma venda para o SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="dadosVenda">Arquivo XML com os dados da venda</param>
        [DllImport("KryptusSat.dll", EntryPoint = "EnviarDadosVenda", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr EnviarDadosVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        /// <summary>
        /// Envia um cancelamento para o SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="chave">Chave do CFe a cancelar</param>
        /// <param name="dadosVenda">Arquivo XML com os dados do cancelamento</param>
        [DllImport("KryptusSat.dll", EntryPoint = "CancelarUltimaVenda", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr CancelarUltimaVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string chave, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        /// <summary>
        /// Consulta o estado do SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        [DllImport("KryptusSat.dll", EntryPoint = "ConsultarSAT", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr ConsultarSAT(int numeroSessao);

        /// <summary>
        /// Associa a assinatura do aplicativo comercial ao SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="CNPJvalue">CNPJ do contribuinte.</param>
        /// <param name="assinaturaCNPJs">arquivo do conjunto de chaves requerido pelo equipamento SAT em arquivo ASCII Texto para associação. A assinatura deve gerada na seguinte sequência: CNPJ do contribuinte e CNPJ da empresa desenvolvedora. </param>
        [DllImport("KryptusSat.dll", EntryPoint = "AssociarAssinatura", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr AssociarAssinatura(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao,
            [MarshalAs(UnmanagedType.LPStr)] string CNPJvalue, [MarshalAs(UnmanagedType.LPStr)] string assinaturaCNPJs);

        #endregion

        #region Envia venda

        /// <summary>
        /// Uses the inherited codigoAtivacao as the activation code for the sale.
        /// </summary>
        public override IntPtr EnviarVenda(Entidades.DadosVenda venda)
        {
            try
            {
                // The explicit LPStr marshals each string as ANSI and not UTF-16, despite
                // CharSet.Unicode. Characters the ANSI code page cannot hold are replaced. The
                // driver's pointer is passed back as is.
                return EnviarDadosVenda(venda.NumeroSessao, this.codigoAtivacao, venda.Xml);
            }
            catch (Exception)
            {
                // Managed failures, such as DllNotFoundException or EntryPointNotFoundException,
                // become a plain Exception with only this text. By default on .NET Framework 4.x,
                // an access violation inside the driver is not caught by this block.
                throw new Exception("Falha ao tentar enviar o CFe.");
            }
        }
        #endregion

        #region Cancelar Venda

        public override IntPtr CancelarVenda(Entidades.DadosCancelamento cancelamento)
        {
            try
            {
                // The driver reads session, activation code, key and XML by position. A swap among
                // the strings would not be flagged by the compiler.
                return CancelarUltimaVenda(cancelamento.NumeroSessao, this.codigoAtivacao, cancelamento.Chave, cancelamento.Xml);
            }
            catch (Exception)
            {
                throw new Exception("Falha ao tentar cancelar o CFe.");
            }
        }
        #endregion

        #region Consultar Status Do SAT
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
        #endregion

        #region Associar assinatura
        /// <summary>
        /// Receives its own activation code and does not read the stored field. CNPJvalue precedes
        /// assinaturaCNPJs.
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
        #endregion
    }
}
