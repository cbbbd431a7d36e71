using Jalritor.SAT.Product;
using System;
using System.Runtime.InteropServices;

namespace Jalritor.SAT.ConcreteProduct
{
    /// <summary>
    /// Binds the shared Sat operations to ElginSat.dll through static Cdecl imports. The entry
    /// point names are the same for every brand, and only the library name selects the driver. The
    /// DLL is resolved when a method is first called.
    /// </summary>
    public class Elgin : Sat
    {
        #region DLL das funcionalidades

        /// <summary>
        /// Envia uma venda para o SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="dadosVenda">Arquivo XML com os dados da venda</param>
        [DllImport("ElginSat.dll", EntryPoint = "EnviarDadosVenda", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr EnviarDadosVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        /// <summary>
        /// Envia um cancelamento para o SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="chave">Chave do CFe a cancelar</param>
        /// <param name="dadosVenda">Arquivo XML com os dados do cancelamento</param>
        [DllImport("ElginSat.dll", EntryPoint = "CancelarUltimaVenda", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr CancelarUltimaVenda(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao, [MarshalAs(UnmanagedType.LPStr)] string chave, [MarshalAs(UnmanagedType.LPStr)] string dadosVenda);

        /// <summary>
        /// Consulta o estado do SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        [DllImport("ElginSat.dll", EntryPoint = "ConsultarSAT", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr ConsultarSAT(int numeroSessao);

        /// <summary>
        /// Associa a assinatura do aplicativo comercial ao SAT
        /// </summary>
        /// <param name="numeroSessao">Número de sessão usado na chamada à função</param>
        /// <param name="codigoDeAtivacao">Código de ativação do SAT</param>
        /// <param name="CNPJvalue">CNPJ do contribuinte.</param>
        /// <param name="assinaturaCNPJs">arquivo do conjunto de chaves requerido pelo equipamento SAT em arquivo ASCII Texto para associação. A assinatura deve gerada na seguinte sequência: CNPJ do contribuinte e CNPJ da empresa desenvolvedora. </param>
        [DllImport("ElginSat.dll", EntryPoint = "AssociarAssinatura", CharSet = CharSet.Unicode, CallingConvention = CallingConvention.Cdecl)]
        public static extern IntPtr AssociarAssinatura(int numeroSessao, [MarshalAs(UnmanagedType.LPStr)] string codigoDeAtivacao,
            [MarshalAs(UnmanagedType.LPStr)] string CNPJvalue, [MarshalAs(UnmanagedType.LPStr)] string assinaturaCNPJs);

        #endregion

        #region Envia venda

        /// <summary>
        /// Sends the sale using the activation code from the inherited codigoAtivacao field.
        /// </summary>
        public override IntPtr EnviarVenda(Entidades.DadosVenda venda)
        {
            try
            {
                // Because of the explicit LPStr attribute, the strings are converted to ANSI, not
                // UTF-16, despite CharSet.Unicode. Characters outside the ANSI code page are
                // replaced during conversion. The IntPtr from the driver is returned as is.
                return EnviarDadosVenda(venda.NumeroSessao, this.codigoAtivacao, venda.Xml);
            }
            catch (Exception)
            {
                // Any managed exception, including DllNotFoundException, is rethrown as a plain
                // Exception with only this message.
                throw new Exception("Falha ao tentar enviar o CFe.");
            }
        }
        #endregion

        #region Cancelar Venda

        public override IntPtr CancelarVenda(Entidades.DadosCancelamento cancelamento)
        {
            try
            {
                // The order is session, activation code, key, then XML. All four are positional,
                // and the last three are strings that the compiler will not tell apart.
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
        /// Takes its own activation code argument and does not use the stored field. CNPJvalue must
        /// come before assinaturaCNPJs.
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
