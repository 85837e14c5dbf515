Option Strict On
Option Explicit On

Imports System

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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("BrareNex.Libraries.Resources", GetType(Resources).Assembly)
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
        
        Friend ReadOnly Property Date__ddMMyyyy() As String
            Get
                Return ResourceManager.GetString("Date__ddMMyyyy", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Date__yyyyMMdd() As String
            Get
                Return ResourceManager.GetString("Date__yyyyMMdd", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property DateTime__ddMMyyyy_HHmm() As String
            Get
                Return ResourceManager.GetString("DateTime__ddMMyyyy_HHmm", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property DateTime__yyyyMMdd_HHmm() As String
            Get
                Return ResourceManager.GetString("DateTime__yyyyMMdd_HHmm", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Float() As String
            Get
                Return ResourceManager.GetString("Float", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Int() As String
            Get
                Return ResourceManager.GetString("Int", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Positive_Int() As String
            Get
                Return ResourceManager.GetString("Positive_Int", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Postive_Float() As String
            Get
                Return ResourceManager.GetString("Positive_Float", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Time__HHmm() As String
            Get
                Return ResourceManager.GetString("Time__HHmm", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
