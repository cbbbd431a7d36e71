Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Res_NCM
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New()
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AtualizacaoDataBase.Res_NCM", GetType(Res_NCM).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxAL19_2_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxAL19_2_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxAM20_1_B() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxAM20_1_B", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxBA18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxBA18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxDF18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxDF18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxES18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxES18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxGO18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxGO18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxMA18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxMA18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxMG18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxMG18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxMS18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxMS18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxMT18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxMT18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxPA19_2_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxPA19_2_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxPB18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxPB18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxPE18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxPE18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxPI18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxPI18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxPR18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxPR18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxRJ18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxRJ18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxRS18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxRS18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxSC18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxSC18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxSE18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxSE18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxSP18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxSP18_1_A", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property TabelaIBPTaxTO18_1_A() As String
            Get
                Return ResourceManager.GetString("TabelaIBPTaxTO18_1_A", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
