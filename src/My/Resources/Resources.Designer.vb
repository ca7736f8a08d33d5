Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("canvas.Resources", GetType(Resources).Assembly)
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
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorHighlighterBlack() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorHighlighterBlack", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorHighlighterBlue() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorHighlighterBlue", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorHighlighterColorful() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorHighlighterColorful", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorHighlighterGreen() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorHighlighterGreen", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorHighlighterRed() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorHighlighterRed", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorHighlighterWhite() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorHighlighterWhite", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorHighlighterYellow() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorHighlighterYellow", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorMarkerBlack() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorMarkerBlack", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorMarkerBlue() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorMarkerBlue", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorMarkerColorful() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorMarkerColorful", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorMarkerGreen() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorMarkerGreen", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorMarkerOrange() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorMarkerOrange", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorMarkerRed() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorMarkerRed", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorMarkerWhite() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorMarkerWhite", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorStylographBlack() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorStylographBlack", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorStylographBlue() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorStylographBlue", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorStylographColorful() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorStylographColorful", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorStylographGreen() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorStylographGreen", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorStylographOrange() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorStylographOrange", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorStylographRed() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorStylographRed", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Byte[].
        '''</summary>
        Friend ReadOnly Property CursorStylographWhite() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("CursorStylographWhite", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
    End Module
End Namespace
