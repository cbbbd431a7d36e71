Namespace My.Resources
	
	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
	 Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
	Friend Module Resources
		
		Private resourceMan As Global.System.Resources.ResourceManager
		
		Private resourceCulture As Global.System.Globalization.CultureInfo
		
		'<summary>
		'  Retorna a instância de ResourceManager armazenada em cache usada por essa classe.
		'</summary>
		<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
		Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
			Get
				If Object.ReferenceEquals(resourceMan, Nothing) Then
					Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Jalritor.ERP.PDVSinc.Resources", GetType(Resources).Assembly)
					resourceMan = temp
				End If
				Return resourceMan
			End Get
		End Property
		
		'<summary>
		'  Substitui a propriedade CurrentUICulture do thread atual para todas as
		'  pesquisas de recursos que usam essa classe de recurso fortemente tipado.
		'</summary>
		<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
		Friend Property Culture() As Global.System.Globalization.CultureInfo
			Get
				Return resourceCulture
			End Get
			Set
				resourceCulture = value
			End Set
		End Property
		
		'<summary>
		'  Consulta um recurso localizado do tipo System.Drawing.Bitmap.
		'</summary>
		Friend ReadOnly Property ajax_loader() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("ajax_loader", resourceCulture)
				Return CType(obj,System.Drawing.Bitmap)
			End Get
		End Property
		
		'<summary>
		'  Consulta um recurso localizado do tipo System.Drawing.Bitmap.
		'</summary>
		Friend ReadOnly Property bars_solid_blue() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("bars_solid_blue", resourceCulture)
				Return CType(obj,System.Drawing.Bitmap)
			End Get
		End Property
		
		'<summary>
		'  Consulta um recurso localizado do tipo System.Drawing.Bitmap.
		'</summary>
		Friend ReadOnly Property delete16() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("delete16", resourceCulture)
				Return CType(obj,System.Drawing.Bitmap)
			End Get
		End Property
		
		'<summary>
		'  Consulta um recurso localizado do tipo System.Drawing.Icon semelhante a (Ícone).
		'</summary>
		Friend ReadOnly Property favicon() As System.Drawing.Icon
			Get
				Dim obj As Object = ResourceManager.GetObject("favicon", resourceCulture)
				Return CType(obj,System.Drawing.Icon)
			End Get
		End Property
		
		'<summary>
		'  Consulta um recurso localizado do tipo System.Drawing.Bitmap.
		'</summary>
		Friend ReadOnly Property lapis() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("lapis", resourceCulture)
				Return CType(obj,System.Drawing.Bitmap)
			End Get
		End Property
		
		'<summary>
		'  Consulta um recurso localizado do tipo System.Drawing.Bitmap.
		'</summary>
		Friend ReadOnly Property Logo() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Logo", resourceCulture)
				Return CType(obj,System.Drawing.Bitmap)
			End Get
		End Property
		
		'<summary>
		'  Consulta um recurso localizado do tipo System.Drawing.Bitmap.
		'</summary>
		Friend ReadOnly Property LogoEvvavex() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("LogoEvvavex", resourceCulture)
				Return CType(obj,System.Drawing.Bitmap)
			End Get
		End Property
		
		'<summary>
		'  Consulta um recurso localizado do tipo System.Drawing.Bitmap.
		'</summary>
		Friend ReadOnly Property process() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("process", resourceCulture)
				Return CType(obj,System.Drawing.Bitmap)
			End Get
		End Property
		
		'<summary>
		'  Consulta um recurso localizado do tipo System.Drawing.Bitmap.
		'</summary>
		Friend ReadOnly Property Sinc() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("Sinc", resourceCulture)
				Return CType(obj,System.Drawing.Bitmap)
			End Get
		End Property
		
		'<summary>
		'  Consulta um recurso localizado do tipo System.Drawing.Bitmap.
		'</summary>
		Friend ReadOnly Property times_circle_regular_red() As System.Drawing.Bitmap
			Get
				Dim obj As Object = ResourceManager.GetObject("times_circle_regular_red", resourceCulture)
				Return CType(obj,System.Drawing.Bitmap)
			End Get
		End Property
	End Module
End Namespace
