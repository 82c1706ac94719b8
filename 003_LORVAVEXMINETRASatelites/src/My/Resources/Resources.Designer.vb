Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Resources", GetType(Resources).Assembly)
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
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AFECTADOCUMENTO_INSERT() As String
            Get
                Return ResourceManager.GetString("AFECTADOCUMENTO_INSERT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AfectaExistencia_DELETE() As String
            Get
                Return ResourceManager.GetString("AfectaExistencia_DELETE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AfectaExistencia_INSERT() As String
            Get
                Return ResourceManager.GetString("AfectaExistencia_INSERT", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AfectaExistencia_UPDATE() As String
            Get
                Return ResourceManager.GetString("AfectaExistencia_UPDATE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property AfectaRelacion_UPDATE() As String
            Get
                Return ResourceManager.GetString("AfectaRelacion_UPDATE", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Ajuste_ent_sal() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Ajuste_ent_sal", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property COM_RPT_ACUSE() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("COM_RPT_ACUSE", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property COM_RPT_DocumentoGeneralID() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("COM_RPT_DocumentoGeneralID", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property COM_RPT_FORMATOOC() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("COM_RPT_FORMATOOC", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property COM_RPT_FORMATORC() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("COM_RPT_FORMATORC", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property COM_RPT_OCXFECHA() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("COM_RPT_OCXFECHA", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property COM_RPT_OCXFECHA1() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("COM_RPT_OCXFECHA1", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property COM_RPT_RequisicionesEspeciales() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("COM_RPT_RequisicionesEspeciales", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Devolucion() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Devolucion", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DevolucionaDepto() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DevolucionaDepto", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Entrada() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Entrada", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FondoInventarioNet() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FondoInventarioNet", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Group() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Group", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_AnaliticoCXP() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_AnaliticoCXP", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_ArtFaltaCapturar() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_ArtFaltaCapturar", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_Articulos02() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_Articulos02", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_Articulos2015() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_Articulos2015", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_ArticulosLentoMovimiento() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_ArticulosLentoMovimiento", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_ArticulosXGrupo() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_ArticulosXGrupo", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_CatalogoArticulos() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_CatalogoArticulos", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_CostoArtXDeptoXGrupo() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_CostoArtXDeptoXGrupo", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_COSTODEPTODET() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_COSTODEPTODET", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_CostoXDepto() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_CostoXDepto", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_CostoXDepto_01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_CostoXDepto_01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_CostoXProveedor() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_CostoXProveedor", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_DocumentoGeneral() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_DocumentoGeneral", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_EntradasySalidas() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_EntradasySalidas", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_EntradasySalidasDoc() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_EntradasySalidasDoc", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_EntradasySalidasID() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_EntradasySalidasID", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_Existencia() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_Existencia", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_Existencia01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_Existencia01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_ExistenciaEx() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_ExistenciaEx", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_ExistenciaFinal() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_ExistenciaFinal", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_ExistenciaXGrupo() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_ExistenciaXGrupo", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_FormatoInventarioFisico() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_FormatoInventarioFisico", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_FormatoInvFisico02() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_FormatoInvFisico02", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_InventarioFisico() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_InventarioFisico", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_Kardex() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_Kardex", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_MaximosYMinimos() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_MaximosYMinimos", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_MaxYMinStock01() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_MaxYMinStock01", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property INV_RPT_SalidasXTraspaso() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("INV_RPT_SalidasXTraspaso", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property inventarionet_02() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("inventarionet_02", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Inventarios() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Inventarios", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property Kardex_LayoutDefaultOC() As String
            Get
                Return ResourceManager.GetString("Kardex_LayoutDefaultOC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OC_Activos_Fijos() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OC_Activos_Fijos", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OC_Difridos() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OC_Difridos", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OC_Insumos() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OC_Insumos", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property OC_Servicios() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OC_Servicios", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property print() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("print", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ProgramCode() As String
            Get
                Return ResourceManager.GetString("ProgramCode", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ProgramCodeCompras() As String
            Get
                Return ResourceManager.GetString("ProgramCodeCompras", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Req_Almacen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Req_Almacen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Req_Compras() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Req_Compras", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Req_Deptos() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Req_Deptos", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_ArticulosNegativos() As String
            Get
                Return ResourceManager.GetString("RPT_ArticulosNegativos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_CatalogodeArticulosXGrupos() As String
            Get
                Return ResourceManager.GetString("RPT_CatalogodeArticulosXGrupos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_ConfigGeneral() As String
            Get
                Return ResourceManager.GetString("RPT_ConfigGeneral", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_DocumentoGeneral() As String
            Get
                Return ResourceManager.GetString("RPT_DocumentoGeneral", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_EntradasySalidas() As String
            Get
                Return ResourceManager.GetString("RPT_EntradasySalidas", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_FormatoInvFisico() As String
            Get
                Return ResourceManager.GetString("RPT_FormatoInvFisico", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_InventarioFisico() As String
            Get
                Return ResourceManager.GetString("RPT_InventarioFisico", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_TipoDocumento() As String
            Get
                Return ResourceManager.GetString("RPT_TipoDocumento", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RPT_TraspasoAlmacen() As String
            Get
                Return ResourceManager.GetString("RPT_TraspasoAlmacen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Salida() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Salida", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SalidaDirecta() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SalidaDirecta", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Salidaxtraspaso() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Salidaxtraspaso", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_ArticulosLentoMovimiento() As String
            Get
                Return ResourceManager.GetString("SP_ArticulosLentoMovimiento", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_CAMBIOPRECIOS() As String
            Get
                Return ResourceManager.GetString("SP_CAMBIOPRECIOS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_CatalogoArticulos() As String
            Get
                Return ResourceManager.GetString("SP_CatalogoArticulos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_CatalogoArticulosXGrupo() As String
            Get
                Return ResourceManager.GetString("SP_CatalogoArticulosXGrupo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_COM_CONFIGGENERAL() As String
            Get
                Return ResourceManager.GetString("SP_COM_CONFIGGENERAL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_COM_DocumentoGeneralID() As String
            Get
                Return ResourceManager.GetString("SP_COM_DocumentoGeneralID", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_COM_FORMATORC() As String
            Get
                Return ResourceManager.GetString("SP_COM_FORMATORC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_COM_GeneraAperturaDia() As String
            Get
                Return ResourceManager.GetString("SP_COM_GeneraAperturaDia", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_COM_GeneraCierreDia() As String
            Get
                Return ResourceManager.GetString("SP_COM_GeneraCierreDia", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_COM_OCXFECHA() As String
            Get
                Return ResourceManager.GetString("SP_COM_OCXFECHA", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_COM_REQESPECIALES() As String
            Get
                Return ResourceManager.GetString("SP_COM_REQESPECIALES", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_CostoArtXDeptoXGrupo() As String
            Get
                Return ResourceManager.GetString("SP_CostoArtXDeptoXGrupo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_CostoArtXDeptoXGrupoDet() As String
            Get
                Return ResourceManager.GetString("SP_CostoArtXDeptoXGrupoDet", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_CostoXDepto() As String
            Get
                Return ResourceManager.GetString("SP_CostoXDepto", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_CostoXProveedor() As String
            Get
                Return ResourceManager.GetString("SP_CostoXProveedor", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_DOCUMENTOGENERALCOM_ID() As String
            Get
                Return ResourceManager.GetString("SP_DOCUMENTOGENERALCOM_ID", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_EntradasySalidasDoc() As String
            Get
                Return ResourceManager.GetString("SP_EntradasySalidasDoc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_EntradasySalidasID() As String
            Get
                Return ResourceManager.GetString("SP_EntradasySalidasID", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_ENTXPROVEEDOR() As String
            Get
                Return ResourceManager.GetString("SP_ENTXPROVEEDOR", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_ExistenciaFinal() As String
            Get
                Return ResourceManager.GetString("SP_ExistenciaFinal", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_FormatoInventarioFisico() As String
            Get
                Return ResourceManager.GetString("SP_FormatoInventarioFisico", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GeneraAperturaDia() As String
            Get
                Return ResourceManager.GetString("SP_GeneraAperturaDia", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GeneraCierreDia() As String
            Get
                Return ResourceManager.GetString("SP_GeneraCierreDia", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GeneraKardex() As String
            Get
                Return ResourceManager.GetString("SP_GeneraKardex", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GeneraKardexEx() As String
            Get
                Return ResourceManager.GetString("SP_GeneraKardexEx", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GeneraKardexXGrupo() As String
            Get
                Return ResourceManager.GetString("SP_GeneraKardexXGrupo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GeneraPolizaAjuste() As String
            Get
                Return ResourceManager.GetString("SP_GeneraPolizaAjuste", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GeneraPolizaEntrada() As String
            Get
                Return ResourceManager.GetString("SP_GeneraPolizaEntrada", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GeneraPolizaSalida() As String
            Get
                Return ResourceManager.GetString("SP_GeneraPolizaSalida", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_GeneraReCalculoExistencia() As String
            Get
                Return ResourceManager.GetString("SP_GeneraReCalculoExistencia", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_INV_ARTFALTACAPTURAR() As String
            Get
                Return ResourceManager.GetString("SP_INV_ARTFALTACAPTURAR", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_INVANALITICOCXP() As String
            Get
                Return ResourceManager.GetString("SP_INVANALITICOCXP", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_MaximosYMinimos() As String
            Get
                Return ResourceManager.GetString("SP_MaximosYMinimos", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_MAXIMOSYMINIMOS1() As String
            Get
                Return ResourceManager.GetString("SP_MAXIMOSYMINIMOS1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SP_SalidasXTraspaso() As String
            Get
                Return ResourceManager.GetString("SP_SalidasXTraspaso", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
