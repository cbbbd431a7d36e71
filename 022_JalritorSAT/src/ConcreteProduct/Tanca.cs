using Jalritor.SAT.Product;
using System;
using System.Runtime.InteropServices;


namespace Jalritor.SAT.ConcreteProduct
{
    /// <summary>
    /// Binds the shared Sat operations to TancaSat.dll with static Cdecl imports. Every brand class
    /// repeats the same entry point names, and only the library name differs. Loading is deferred
    /// until a method is first called.
    /// </summary>
    public class Tanca : Sat
    {
        #region DLL das funcionalidades

        /// <summary>
        /// Envia uma venda para o SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="dadosVenda">Arquivo XML com os dados da venda</param>
        [DllImport("TancaSat.dll", EntryPoint = "EnviarDadosVenda", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr EnviarDadosVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        /// <summary>
        /// Envia um cancelamento para o SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="chave">Chave do CFe a cancelar</param>
        /// <param name="dadosVenda">Arquivo XML com os dados do cancelamento</param>
        [DllImport("TancaSat.dll", EntryPoint = "CancelarUltimaVenda", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr CancelarUltimaVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string chave, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        /// <summary>
        /// Consulta o estado do SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        [DllImport("TancaSat.dll", EntryPoint = "ConsultarSAT", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr ConsultarSAT(int numeroSessao);

        /// <summary>
        /// Associa a assinatura do aplicativo comercial ao SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="CNPJvalue">CNPJ do contribuinte.</param>
        /// <param name="assinaturaCNPJs">arquivo do conjunto de chaves requerido pelo equipamento SAT em arquivo ASCII Texto para associação. A assinatura deve gerada na seguinte sequência: CNPJ do contribuinte e CNPJ da empresa desenvolvedora. </param>
        [DllImport("TancaSat.dll", EntryPoint = "AssociarAssinatura", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr AssociarAssinatura(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao,
            [MarshalAs(UnmanagedType.LPStr)] string CNPJvalue, [MarshalAs(UnmanagedType.LPStr)] string assinaturaCNPJs);

        #endregion

        #region Envia venda

        /// <summary>
        /// The activation code is read from the inherited codigoAtivacao field, so it must be set
        /// before a sale is sent.
        /// </summary>
        public override IntPtr EnviarVenda(Entidades.DadosVenda venda)
        {
            try
            {
                // With explicit LPStr, the strings are converted to null-terminated ANSI, not
                // UTF-16. Text outside the code page is replaced. The driver's pointer is returned
                // without being read.
                return EnviarDadosVenda(venda.NumeroSessao, this.codigoAtivacao, venda.Xml);
            }
            catch (Exception)
            {
                // A missing DLL or entry point fails here on the first call and is reported only
                // through this message.
                throw new Exception("Falha ao tentar enviar o CFe.");
            }
        }
        #endregion

        #region Cancelar Venda

        public override IntPtr CancelarVenda(Entidades.DadosCancelamento cancelamento)
        {
            try
            {
                // The order is session, activation code, key, XML. The three strings are told
                // apart only by position.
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
        /// Only this operation receives the activation code as a parameter, and the stored field is
        /// unused. CNPJvalue must precede assinaturaCNPJs.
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
