' Defines an expense record, typed application settings and the module that exposes them as
' My.Settings. The settings class builds one synchronized shared instance, and the module's
' Settings property always returns that same instance. Debug is application scoped, so it is
' read-only at run time and is True whenever the config file supplies no value.
Namespace Meltenex
Public Class Expens
    Public type As String
    Public frequency As String
    Public amount As Decimal
End Class
End Namespace

Namespace My
  <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "14.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
  Partial Friend NotInheritable Class MySettings
      Inherits Global.System.Configuration.ApplicationSettingsBase
    
      ''' <summary>
      ''' Synchronized wraps the new instance so that threads using the shared settings are
      ''' serialized; the CType is needed because Synchronized returns the base SettingsBase type.
      ''' </summary>
      Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)
    
        Public Shared Function GetDefaultInstance() As MySettings
            Return defaultInstance
        End Function
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public ReadOnly Property Debug() As Boolean
            Get
                ' The indexer returns Object from the settings store, and CType throws if the
                ' stored value cannot be converted to Boolean.
                Return CType(Me("Debug"),Boolean)
            End Get
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module AppSettingsModule
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.Can.My.MySettings
            Get
                Return Global.Can.My.MySettings.GetDefaultInstance()
            End Get
        End Property
    End Module
End Namespace
