using Jalritor.SAT.Product;
using System;
using System.Runtime.InteropServices;

namespace Jalritor.SAT.ConcreteProduct
{
    /// <summary>
    /// Binds the shared Sat operations to JetwaySat.dll. The Cdecl convention on every import has
    /// to agree with the driver's exports, or the stack is left unbalanced after each call. The
    /// library loads lazily on the first call.
    /// </summary>
    public class Jetway : Sat
    {
        #region DLL das funcionalidades

        /// <summary>
        /// Envia uma venda para o SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="dadosVenda">Arquivo XML com os dados da venda</param>
        [DllImport("JetwaySat.dll", EntryPoint = "EnviarDadosVenda", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr EnviarDadosVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        /// <summary>
        /// Envia um cancelamento para o SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="chave">Chave do CFe a cancelar</param>
        /// <param name="dadosVenda">Arquivo XML com os dados do cancelamento</param>
        [DllImport("JetwaySat.dll", EntryPoint = "CancelarUltimaVenda", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr CancelarUltimaVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string chave, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        /// <summary>
        /// Consulta o estado do SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        [DllImport("JetwaySat.dll", EntryPoint = "ConsultarSAT", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr ConsultarSAT(int numeroSessao);

        /// <summary>
        /// Associa a assinatura do aplicativo comercial ao SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="CNPJvalue">CNPJ do contribuinte.</param>
        /// <param name="assinaturaCNPJs">arquivo do conjunto de chaves requerido pelo equipamento SAT em arquivo ASCII Texto para associação. A assinatura deve gerada na seguinte sequência: CNPJ do contribuinte e CNPJ da empresa desenvolvedora. </param>
        [DllImport("JetwaySat.dll", EntryPoint = "AssociarAssinatura", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr AssociarAssinatura(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao,
            [MarshalAs(UnmanagedType.LPStr)] string CNPJvalue, [MarshalAs(UnmanagedType.LPStr)] string assinaturaCNPJs);

        #endregion

        #region Envia venda

        /// <summary>
        /// The activation code comes from the base class field, so it must already be set before a
        /// sale is sent.
        /// </summary>
        public override IntPtr EnviarVenda(Entidades.DadosVenda venda)
        {
            try
            {
                // The strings are marshalled as null-terminated ANSI because LPStr takes
                // precedence over CharSet.Unicode. A null Xml becomes a null pointer. The pointer
                // returned by the driver goes to the caller without being read.
                return EnviarDadosVenda(venda.NumeroSessao, this.codigoAtivacao, venda.Xml);
            }
            catch (Exception)
            {
                // The first call with the DLL or an entry point missing fails here. The caller
                // gets this text without the original exception.
                throw new Exception("Falha ao tentar enviar o CFe.");
            }
        }
        #endregion

        #region Cancelar Venda

        public override IntPtr CancelarVenda(Entidades.DadosCancelamento cancelamento)
        {
            try
            {
                // Chave and Xml are both strings and are matched only by position, so swapping
                // them compiles but sends the wrong values to the driver.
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
        /// Only this operation receives the activation code as an argument, and the inherited
        /// codigoAtivacao is not used.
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
