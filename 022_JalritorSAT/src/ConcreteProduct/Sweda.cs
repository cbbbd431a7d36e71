using Jalritor.SAT.Product;
using System;
using System.Runtime.InteropServices;

namespace Jalritor.SAT.ConcreteProduct
{
    /// <summary>
    /// Binds the shared Sat operations to SwedaSat.dll. Every import uses Cdecl, so the caller
    /// clears the stack, and this must match how the driver exports its functions. The library is
    /// loaded on the first call, not when the object is created.
    /// </summary>
    public class Sweda : Sat
    {

        #region DLL das funcionalidades

        /// <summary>
        /// Envia uma venda para o SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="dadosVenda">Arquivo XML com os dados da venda</param>
        [DllImport("SwedaSat.dll", EntryPoint = "EnviarDadosVenda", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr EnviarDadosVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        /// <summary>
        /// Envia um cancelamento para o SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="chave">Chave do CFe a cancelar</param>
        /// <param name="dadosVenda">Arquivo XML com os dados do cancelamento</param>
        [DllImport("SwedaSat.dll", EntryPoint = "CancelarUltimaVenda", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr CancelarUltimaVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string chave, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        /// <summary>
        /// Consulta o estado do SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        [DllImport("SwedaSat.dll", EntryPoint = "ConsultarSAT", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr ConsultarSAT(int numeroSessao);

        /// <summary>
        /// Associa a assinatura do aplicativo comercial ao SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="CNPJvalue">CNPJ do contribuinte.</param>
        /// <param name="assinaturaCNPJs">arquivo do conjunto de chaves requerido pelo equipamento SAT em arquivo ASCII Texto para associação. A assinatura deve gerada na seguinte sequência: CNPJ do contribuinte e CNPJ da empresa desenvolvedora. </param>
        [DllImport("SwedaSat.dll", EntryPoint = "AssociarAssinatura", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr AssociarAssinatura(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao,
            [MarshalAs(UnmanagedType.LPStr)] string CNPJvalue, [MarshalAs(UnmanagedType.LPStr)] string assinaturaCNPJs);

        #endregion

        #region Envia venda

        /// <summary>
        /// Uses the activation code stored in the base class field, not one supplied by the caller.
        /// </summary>
        public override IntPtr EnviarVenda(Entidades.DadosVenda venda)
        {
            try
            {
                // The LPStr attribute on each string parameter overrides CharSet.Unicode, so the
                // driver receives null-terminated ANSI text. A null Xml arrives as a null pointer.
                // The returned pointer is passed back to the caller unread.
                return EnviarDadosVenda(venda.NumeroSessao, this.codigoAtivacao, venda.Xml);
            }
            catch (Exception)
            {
                // A missing DLL or entry point shows up here on the first call and is replaced by
                // this fixed message. The original exception is not attached.
                throw new Exception("Falha ao tentar enviar o CFe.");
            }
        }
        #endregion

        #region Cancelar Venda

        public override IntPtr CancelarVenda(Entidades.DadosCancelamento cancelamento)
        {
            try
            {
                // Chave and Xml are both strings, so swapping them still compiles. The driver
                // reads its arguments by position, so they must stay in this order.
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
        /// Unlike the other operations, this one takes the activation code as a parameter and does
        /// not use codigoAtivacao.
        /// </summary>
        public override IntPtr AssociarAssinaturaSAT(int numeroSessao, string codigoDeAtivacao, string CNPJvalue, string assinaturaCNPJs)
        {
            try
            {
                return AssociarAssinatura(numeroSessao, codigoDeAtivacao, CNPJvalue, assinaturaCNPJs);
            }catch(Exception )
            {
                throw new Exception("Falha ao tentar comunicação com o SAT.");
            }
        }
        #endregion


    }
}
