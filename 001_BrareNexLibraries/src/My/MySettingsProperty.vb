Option Strict On
Option Explicit On

Namespace My
    ''' <summary> Exposes the settings of this library as My.Settings. </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty
        ''' <summary>
        ''' Lets help lookup find this property under the My.Settings keyword.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.BrareNex.Libraries.My.MySettings
            Get
                ' Returns the shared Default instance, so every use of My.Settings reads and
                ' writes the same settings object.
                Return Global.BrareNex.Libraries.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
