Option Strict On
Option Explicit On

Namespace My.Resources
    
    '''<summary>
    '''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ZenneNo.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  すべてについて、現在のスレッドの CurrentUICulture プロパティをオーバーライドします
        '''  現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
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
        '''  blueDown に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property blueDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("blueDown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  blueUp に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property blueUp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("blueUp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  greenDown に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property greenDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("greenDown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  greenUp に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property greenUp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("greenUp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  itemdelete に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property itemdelete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("itemdelete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  moveFirst に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property moveFirst() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("moveFirst", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  moveLast に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property moveLast() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("moveLast", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  moveNext に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property moveNext() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("moveNext", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  movePrevious に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property movePrevious() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("movePrevious", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  navBack に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property navBack() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("navBack", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  navDown に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property navDown() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("navDown", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  navForward に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property navForward() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("navForward", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  navUp に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property navUp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("navUp", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  search16 に類似したローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property search16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("search16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
